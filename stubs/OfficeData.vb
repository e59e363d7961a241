Imports System.IO
Imports System.Reflection

' The data files of the Outlook, CDO (MAPI.Session), Lotus Notes and David stand-ins: one plain text file per host
' in one folder, SOLVOLIO_OFFICE_DATA if set, else ~/.config/SolvoLio/OfficeData/ (README). A file is a list of
' items: a line "[Kind]" starts an item, each "Name=Value" line below it is one of its fields; "\n" in a value is a
' line break, "\\" a backslash; lines starting with "#" are comments. What the program writes is saved there, and a
' user can add items with any editor.
Public Class OfficeDataFile

    Public ReadOnly FileName As String
    Private ReadOnly Header As String

    Public Sub New(ByVal fileName As String, ByVal header As String)
        Dim folder As String = Environment.GetEnvironmentVariable("SOLVOLIO_OFFICE_DATA")
        If String.IsNullOrEmpty(folder) Then
            folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SolvoLio", "OfficeData")
        End If
        Me.FileName = Path.Combine(folder, fileName)
        Me.Header = header
    End Sub

    ' The items of the file in their order, each as its kind and its fields; no file gives no items.
    Public Function Read() As List(Of KeyValuePair(Of String, Dictionary(Of String, String)))
        Dim items As New List(Of KeyValuePair(Of String, Dictionary(Of String, String)))
        If Not File.Exists(FileName) Then Return items
        For Each line As String In File.ReadAllLines(FileName)
            If line.StartsWith("#") OrElse line.Trim = "" Then Continue For
            If line.StartsWith("[") AndAlso line.TrimEnd.EndsWith("]") Then
                items.Add(New KeyValuePair(Of String, Dictionary(Of String, String))(line.Trim.Trim("["c, "]"c),
                          New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)))
            ElseIf items.Count > 0 AndAlso line.Contains("=") Then
                Dim p As Integer = line.IndexOf("="c)
                items(items.Count - 1).Value(line.Substring(0, p).Trim) = Unescape(line.Substring(p + 1))
            End If
        Next
        Return items
    End Function

    Public Sub Write(ByVal items As List(Of KeyValuePair(Of String, Dictionary(Of String, String))))
        Dim lines As New List(Of String)(Header.Split({vbLf}, StringSplitOptions.None))
        For Each item In items
            lines.Add("[" & item.Key & "]")
            For Each field In item.Value
                lines.Add(field.Key & "=" & field.Value.Replace("\", "\\").Replace(vbCrLf, "\n").Replace(vbLf, "\n"))
            Next
        Next
        Directory.CreateDirectory(Path.GetDirectoryName(FileName))
        File.WriteAllLines(FileName, lines)
    End Sub

    Private Shared Function Unescape(ByVal s As String) As String
        Dim b As New Text.StringBuilder
        Dim i As Integer = 0
        While i < s.Length
            If s(i) = "\"c AndAlso i + 1 < s.Length Then
                b.Append(If(s(i + 1) = "n"c, vbCrLf, s(i + 1).ToString))
                i += 2
            Else
                b.Append(s(i))
                i += 1
            End If
        End While
        Return b.ToString
    End Function

    ' The fields of an item into the public fields of the same names of an object (dates, numbers and flags
    ' converted as written), and back.
    Public Shared Sub ToObject(ByVal fields As Dictionary(Of String, String), ByVal target As Object)
        For Each f As FieldInfo In target.GetType.GetFields()
            If fields.ContainsKey(f.Name) Then
                f.SetValue(target, Convert.ChangeType(fields(f.Name), f.FieldType, Globalization.CultureInfo.InvariantCulture))
            End If
        Next
    End Sub

    Public Shared Function FromObject(ByVal source As Object) As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each f As FieldInfo In source.GetType.GetFields()
            Dim v As Object = f.GetValue(source)
            If TypeOf v Is Date Then
                If CDate(v) <> Date.MinValue Then fields(f.Name) = CDate(v).ToString("yyyy-MM-dd HH:mm:ss")
            ElseIf v IsNot Nothing AndAlso v.ToString <> "" Then
                fields(f.Name) = Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
            End If
        Next
        Return fields
    End Function

End Class
