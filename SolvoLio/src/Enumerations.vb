' Enumerations of the program that its files use without a qualifier. Values follow the
' numbers that the callers store, compare or send (noted per enum).

''' <summary>Resource ids (arrRes columns) of the power dialer status texts, as modPowerDialer uses them (1515-1519); All is 995 ("all").</summary>
Public Enum enumResStr
    All = 995
    [New] = 1515
    InProgress = 1516
    Failed = 1517
    Blocked = 1518
    NotReached = 1519
End Enum

''' <summary>Phone book types that map fields; the type combo index minus 7 (PropertiesForm.Phonebook_TabControl_SelectedIndexChanged), so SQL Server is 0.</summary>
Public Enum enumPhoneBook_Type
    SQLServer = 0
    LDAP = 1
    Excel = 2
    Access = 3
    ODBC = 4
End Enum

''' <summary>Streaming type (dwStreamingType) of clsTSAPI.UM_SessionStreaming: 1 opens/stops the greeting session, 9 sends a message reference "x/y".</summary>
Public Enum enumStreaming
    StopGreeting = 1
    Send_Greeting_Msg = 9
End Enum

''' <summary>Control (dwControl) of UM_SessionStreaming for greetings: record 0, play 2 (as PropertiesForm.UM_VoiceMessageControlling sends them).</summary>
Public Enum enumgreetings
    RecordGreeting = 0
    PlayRecord = 1
    PlayGreeting = 2
    StopPlay = 5
End Enum

''' <summary>Control of UM_SessionStreaming for a voice message to a number; 4 and 14 carry the target number (sendDevice).</summary>
Public Enum enumgreetings_voice
    RecordVoiceMsg = 4
    SendVoiceMsg = 14
End Enum

''' <summary>Image index of the new-communication combo items; the same order as PhoneNewComboSelections (3 = fax).</summary>
Public Enum GUIEnumNewCommunicationSelection
    newPhone = 0
    newBusinessPhone = 1
    newSMS = 2
    newFax = 3
End Enum

''' <summary>SettingsBS.messageplaytypevar: the voice play menu items 1-3 (MainForm.Save_WindowsParameter).</summary>
Public Enum enumPlay
    noplay = 0
    phoneplay = 1
    deviceplay = 2
    fileplay = 3
End Enum

''' <summary>Settings.intSMSNotification: the SMS_cboNotify index 0-2.</summary>
Public Enum enumSMSNotification
    AllCallsNoSMS = 0
    NotificationAfterCallNoResponse = 1
    AllCallsSMS = 2
End Enum

''' <summary>SettingsBS.UpdateMode: Update_radMode0 ("update auto") is 0.</summary>
Public Enum enumUpdateMode
    Background = 0
End Enum

''' <summary>SettingsBS.foregroundvar: 1 = always on top (Buddy_chkOnTop).</summary>
Public Enum enumForeground
    Permanent = 1
End Enum

''' <summary>ResponseErr.UniversialFailure of a TSAPI answer; 0 is no error.</summary>
Public Enum enumphoneerror
    SUCCESS = 0
End Enum

''' <summary>SettingsBS.NewCommBehaviour (default 1).</summary>
Public Enum enumNewCommBehaviour
    SmartDialerMode2 = 2
End Enum

''' <summary>SettingsBS.ExitModevar: the Phone_cboClose index (default 0).</summary>
Public Enum ExitModeValue
    EXIT_ALWAYS = 0
    ASK_ALWAYS = 1
    BACKGROUND = 2
End Enum

''' <summary>SettingsBS.MouseDoubleClick: Phone_cboDoubleClick index 0 ("dial") inserts the number and dials.</summary>
Public Enum Phonebookmouse_DoubleClick
    Insert_phoneNumber = 0
End Enum

''' <summary>Holds the resource ids (arrRes columns) that UserDataDisplay names.</summary>
Public NotInheritable Class resResourceLoader
    Public Enum LangEnum
        RT_DET_INFO = 99 'Info
        RT_OL_PHONEBOOK = 381 'Outlook Contact
        RT_Address = 417 'Address
        RT_TOOLTIP_PHONEBOOK1 = 480 'phonebook
        RT_ATTRIBUTE_GENERAL = 677 'general
        RT_OL_CALENDAR = 826 'Outlook Calendar
        RT_TOOLTIP_PHONEBOOK2 = 1014 'To Phonebook
        RT_TOOLTIP_PHONEBOOK3 = 1190 'others
        ' No other line names these three texts; they take the ids after the highest one in use (1586).
        RT_TOOLTIP_DUPLICATES = 1587
        RT_TOOLTIP_MAP1 = 1588
        RT_AllData_NoName = 1589
    End Enum
End Class
