''' <summary>
''' The icon of a program file in the small (16 x 16) or large (32 x 32) size.
''' </summary>
Public Class clsIcon

    Public Enum IconSize
        SmallIcon = 0
        LargeIcon = 1
    End Enum

    ''' <summary>
    ''' The associated icon of FileName; DefaultFile is used when FileName has none. Nothing when
    ''' neither file gives an icon.
    ''' </summary>
    Public Function GetDefaultIcon(ByVal FileName As String, ByVal Size As IconSize, ByVal DefaultFile As String) As Icon
        Dim pixels As Integer = If(Size = IconSize.LargeIcon, 32, 16)
        For Each f As String In New String() {FileName, DefaultFile}
            Try
                If f.Length > 0 AndAlso IO.File.Exists(f) Then
                    Return New Icon(Icon.ExtractAssociatedIcon(f), pixels, pixels)
                End If
            Catch
            End Try
        Next
        Return Nothing
    End Function

End Class
