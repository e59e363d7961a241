' The enumerations that callers write as modApplication.X (also unqualified and as SolvoLio.X).
Partial Module modApplication

    ''' <summary>
    ''' protocolvar. 1 (H323) and 5 (SIP) are the protocols without TSAPI (clsTSAPI.OpenStream).
    ''' The settings dialog loads TAPIH323/TAPISIP and saves TSAPI_H323/TSAPI_SIP for the same
    ''' check boxes, and checkConnectInfo tests TSAPIandSIP and TSAPIandTAPI (TSAPI with the TAPI 3
    ''' H.323 object goTAPI): these names are one value each.
    ''' </summary>
    Public Enum enumProtocol
        TSAPI = 0
        H323 = 1
        TSAPI_H323 = 2
        TSAPI_SIP = 3
        TAPI = 4
        SIP = 5
        TAPIMODEM = 7
        H323V6 = 8
        SIPV6 = 9
        ACCESSSIP = 10
        NFON_TAPI = 11
        NETCONNEXT = 12
        NFON_JTAPI = 13
        JTAPI = 14
        LVS = 15
        TAPI2 = 16
        SCCPInclwiretap = 17
        OPENSTAGER6 = 18
        OPENSTAGER7 = 19
        CTI_TAPI = 20
        WAVESENDPUB = 21
        WAVESENDPRIV = 22
        SENDKEYSHOOK = 23
        SPI100VE2IP = 24
        SPI100VEIP = 25
        SPI100VEISDN = 26
        SPI100VETEL = 27
        Ericsson = 28
        TAPIH323 = TSAPI_H323
        TAPISIP = TSAPI_SIP
        TSAPIandSIP = TSAPI_SIP
        TSAPIandTAPI = TSAPI_H323
    End Enum

    ''' <summary>
    ''' clsTSAPI.UMSessionState (0-3, clsTSAPI.BufferAnalyse) as UM_SetMessageButtons reads it; the
    ''' same numbers as PropertiesForm.UM_SetGreetingButtons, where 3 (wait) starts the record blink.
    ''' </summary>
    Public Enum UMStates
        access = 0
        play = 1
        record = 2
        wait = 3
    End Enum

    ''' <summary>
    ''' Journal column 5 as numeric text, the rough type (modJournal.enumJournalTypRough):
    ''' call 0, voice 1, text 2, call back 3, fax 5.
    ''' </summary>
    Public Enum JournalMessageStatus
        INCOMINGCONNECTION_NEW = 0
        VOICEMESSAGEHEARD = 1
        INCOMINGMESSAGE = 2
        OUTGOINGMESSAGE = 3
        FAXMESSAGERECEIVED = 5
    End Enum

    ''' <summary>Brand: Splash sets SOLVOLIO; AASTRA and BRAND_AASTRA are one value.</summary>
    Public Enum enumBrand
        SOLVOLIO = 0
        AASTRA = 1
        BRAND_ERICSSON = 2
        BRAND_AASTRA = AASTRA
    End Enum

End Module
