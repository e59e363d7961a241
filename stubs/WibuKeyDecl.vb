' Stand-in for WibuKeyDecl, the declarations of the WibuKey dongle API that modWIBU calls (WKBACCESS,
' WKBSYSTEM, the Wkb* functions, AddStructString). The dongle's run-time is not installed here, so
' every call answers as the API does without run-time or dongle, always: handles and results are 0
' (failure) and WkbGetLastError reports the error. Nothing here lets a licence check pass.
' A global-namespace Module, so modWIBU reaches its functions unqualified and its types as WibuKeyDecl.X.
Public Module WibuKeyDecl

    ''' <summary>Error code that every failed call leaves behind (never 64, "still busy").</summary>
    Private Const NoKeyError As Integer = 102

    ''' <summary>No member is used; a structure needs one.</summary>
    Public Structure WKBSYSTEM
        Public Reserved As Integer
    End Structure

    Public Structure WKBACCESS
        Public flCtrl As Integer
        Public lFirmCode As Integer
        Public lUserCode As Integer
        Public flStdCtrl As Integer
        Public bVersionLow As String
        Public bVersionHigh As String
        Public idNetUser As Integer
        Public pszAppName As Integer
        Public pszServerName As Integer
        Public pszWkNetFile As Integer
        Public usRefreshTime As Integer
        Public pbEncryptSeq As Integer
        Public ulReserved2 As Integer
        Public ulReserved3 As Integer
        Public Plain As String
    End Structure

    ''' <summary>Writes Text and a terminating Chr(0) into Plain at StringAlign (1-based), moves
    ''' StringAlign past it and returns the string's 0-based offset in Plain.</summary>
    Public Function AddStructString(ByRef Plain As String, ByRef StringAlign As Integer, ByVal Text As String) As Integer
        AddStructString = StringAlign - 1
        Mid(Plain, StringAlign) = Text & Chr(0)
        StringAlign += Len(Text) + 1
    End Function

    Public Function WkbGetLastError() As Integer
        Return NoKeyError
    End Function

    Public Function WkbAccess2(ByVal flCtrl As Integer, ByRef Access As WKBACCESS) As Integer
        Return 0
    End Function

    Public Function WkbOpen2(ByVal hwkbsys As Integer, ByVal flCtrl As Integer, ByVal pszPort As String, ByVal lFirmCode As Integer, ByVal lUserCode As Integer, ByVal pvCtrl As Integer) As Integer
        Return 0
    End Function

    Public Function WkbSelect2(ByVal hwkbe As Integer, ByVal flCtrl As Integer, ByVal lSelectCode As Integer, ByVal pvCtrl As Integer) As Integer
        Return 0
    End Function

    Public Function WkbUnSelect2(ByVal hwkbe As Integer) As Integer
        Return 0
    End Function

    Public Function WkbClose2(ByVal hwkbe As Integer) As Integer
        Return 0
    End Function

    Public Function WkbRelease2(ByVal hwkbsys As Integer) As Integer
        Return 0
    End Function

    Public Function WkbGetVersion2(ByVal hwkbsys As Integer) As Integer
        Return 0
    End Function

    Public Function WkbAllocMem(ByVal hwkbsys As Integer, ByVal cbSize As Integer) As Integer
        Return 0
    End Function

    Public Function WkbWriteMem(ByVal hMem As Integer, ByVal Data As String, ByVal cbSize As Integer) As Integer
        Return 0
    End Function

    Public Function WkbReadMem(ByVal hMem As Integer, ByRef Data As String, ByVal cbSize As Integer) As Integer
        Return 0
    End Function

    Public Function WkbCrypt2(ByVal hwkbe As Integer, ByVal flCtrl As Integer, ByVal hMem As Integer, ByVal lOffset As Integer, ByVal cbSize As Integer, ByRef cbResult As Integer) As Integer
        Return 0
    End Function

    ''' <summary>0: the request has not completed (and WkbGetLastError is not 64, so callers stop waiting).</summary>
    Public Function WkbIsComplete(ByVal hRequest As Integer, ByRef Result As Integer) As Integer
        Return 0
    End Function

End Module
