Namespace My.Resources

    'The program's own icon, kept in My\SolvoLio.resx.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module SolvoLio

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("SolvoLio.My.SolvoLio", GetType(SolvoLio).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property SOLVOLIO() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("SOLVOLIO"), System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
