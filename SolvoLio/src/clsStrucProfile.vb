''' <summary>
''' Holds one profile as text fields plus a DataList ArrayList; the Serializable attribute lets the
''' object pass through .NET serialization, which also requires every element placed in DataList to
''' be serializable.
''' </summary>
<Serializable()> _
Public Class clsStrucProfile
    Public GUID As String
    Public Name As String
    Public Active As String
    Public Device As String
    Public TimeAlways As String
    Public StartTime As String
    Public EndTime As String
    Public DateAlways As String
    Public StartDate As String
    Public EndDate As String
    Public WeekDay As String
    Public Type As String
    Public Align As String
    Public DefaultTarget As String
    Public InternExtern As String
    Public LoggedOff As String
    Public WindowsLocked As String
    Public CallerInfo As String
    Public LastCheck As String
    Public LastState As String
    Public DataType As String
    Public DataList As New ArrayList

End Class
