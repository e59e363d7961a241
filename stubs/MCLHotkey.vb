' Stands in for the MCLHotkey library (a component that registers a system-wide hot key with the Windows desktop and
' raises HotkeyPressed when that key is pressed in any program). System-wide hot keys are the desktop's own service,
' which this machine does not offer: here the component keeps its key settings and raises HotkeyPressed when its key
' is pressed while a window of this program has the focus. Keys pressed in other programs are not seen.
' Written from the callers in SolvoLio/src only (modStartUp.Start_Hotkeys, MainForm Hotkey1..3).
Namespace MCLHotkey

    Public Class SystemWideHotkeyComponent
        Inherits System.ComponentModel.Component
        Implements IMessageFilter

        Public Event HotkeyPressed(ByVal sender As Object, ByVal e As EventArgs)

        Public Altkey As Boolean
        Public ControlKey As Boolean
        Public ShiftKey As Boolean
        Private _hotKey As Keys = Keys.None
        Private _listening As Boolean

        ''' <summary>The key (without modifiers); setting one starts listening on the calling (UI) thread.</summary>
        Public Property HotKey As Keys
            Get
                Return _hotKey
            End Get
            Set(value As Keys)
                _hotKey = value
                If Not _listening AndAlso value <> Keys.None Then Application.AddMessageFilter(Me) : _listening = True
            End Set
        End Property

        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Const WM_KEYDOWN As Integer = &H100, WM_SYSKEYDOWN As Integer = &H104
            If (m.Msg <> WM_KEYDOWN AndAlso m.Msg <> WM_SYSKEYDOWN) OrElse _hotKey = Keys.None Then Return False
            Dim key As Keys = CType(CInt(m.WParam.ToInt64() And Keys.KeyCode), Keys)
            Dim mods As Keys = Control.ModifierKeys
            If key <> (_hotKey And Keys.KeyCode) OrElse ((mods And Keys.Alt) <> 0) <> Altkey OrElse
               ((mods And Keys.Control) <> 0) <> ControlKey OrElse ((mods And Keys.Shift) <> 0) <> ShiftKey Then Return False
            RaiseEvent HotkeyPressed(Me, EventArgs.Empty)
            Return True ' the key is taken, as a registered hot key would be
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If _listening Then Application.RemoveMessageFilter(Me) : _listening = False
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
