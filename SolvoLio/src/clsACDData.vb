''' <summary>
''' Holds a group name, an ACD state that starts as Undefined, and button visibility whose Clerical,
''' Pause and Ready entries all start Hidden.
''' </summary>
Public Class clsACDData
    Public Group As String
    Public State As AllCommunications.enumACDState = AllCommunications.enumACDState.Undefined
    Public ButtonACDVisibility As New AllCommunications.strucACDButtonVisibility With {
                .Clerical = AllCommunications.enumVisibility.Hidden,
                .Pause = AllCommunications.enumVisibility.Hidden,
                .Ready = AllCommunications.enumVisibility.Hidden
                }
End Class
