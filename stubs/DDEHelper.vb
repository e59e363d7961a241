' Stands in for BackStage_DDEHelper (a COM helper, DDEHelper.exe, that hands call data to other programs over Windows
' DDE). DDE is a Windows service that this machine does not have: a plain stand-in; the program only creates it
' (modStartUp.Start_DDE).
Namespace BackStage_DDEHelper

    Public Class clsDDEHelperClass
    End Class

End Namespace
