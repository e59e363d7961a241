' Looks up contact entries for a name or phone number by building search URLs for country-specific
' online directories and returning the matches as XML or CSV text. GetContact classifies the input
' with getAddresstype, works out a two-letter domain either from the caller's country code or from
' an international prefix on the number, and picks one or more providers for that domain.
' Providers are tried in order through clsNavigate, and the loop stops at the first one that fills
' the shared contact list. Country plans from CC_TLD.TXT are loaded once into
' garrListAreaCodeDomains. Per-country area-code files are loaded into garrListAreaCode the first
' time they are needed, and GetContact, getCountryCodeFromNumber, getCountryCodeFromDomain and
' CountryCodeRemove all read these lists.
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Security

Public Class SolvoLioLocatorService

    'Class Declarations
    Private Class clsAreaCode
        ''' <summary>
        ''' One line of an area-code file: AreaCode is the first field and Name the optional second
        ''' field, both as text.
        ''' </summary>
        Public AreaCode As String = ""
        Public Name As String = ""
    End Class
    ''' <summary>
    ''' Records the inputs of the most recent GetContact call; FormatResultData holds the integer
    ''' format number converted to text.
    ''' </summary>
    Private Class clsDataReceived
        Public LicenseCode As String = ""
        Public NameOrNumber As String = ""
        Public FormatResultData As String = ""
        Public CountryCode As String = ""

    End Class
    ''' <summary>
    ''' Result of getPhoneNumberSplitted: Areacode always carries a leading "0", AreacodeStraight
    ''' never does, and LocalNumber is Number with the zero-prefixed area code cut off the front.
    ''' </summary>
    Private Class clsPhoneNumber
        Public Number As String = ""
        Public LocalNumber As String = ""
        Public Areacode As String = ""
        Public AreacodeStraight As String = ""

    End Class
    ''' <summary>
    ''' One CC_TLD.TXT entry. CountryCode is matched as a text prefix of a "+"-normalised number,
    ''' and PredigitsNational replaces that prefix when the number is turned into national form.
    ''' </summary>
    Friend Class clsNumberPlan
        Public Name As String = ""
        Public TopLevelDomain As String = ""
        Public CountryCode As String = ""
        Public PredigitsNational As String = ""
    End Class

    ''' <summary>
    ''' Settings holder; GetContact and the helpers in this class do not read these fields.
    ''' </summary>
    Private Class clsSettings
        Public strProxyURL As String = ""
        Public strLogPath As String = ""
    End Class

    ''' <summary>
    ''' Per-call status. GetContact only uses Errtext: a non-empty value stops the single-pass loop
    ''' and becomes the returned text.
    ''' </summary>
    Private Class clsLogData
        Public Errtext As String = ""
        Public RecCount As Integer = 0
        Public IPHost As String = ""
    End Class


    ''' <summary>
    ''' Result of getAddresstype; GetContact accepts only Name and Phonenumber, and every other
    ''' value produces an error string.
    ''' </summary>
    Friend Enum enumAddressType
        Undefined = 0
        Phonenumber = 1
        IPAddress = 2
        URI = 3
        Name = 4
    End Enum

    ''' <summary>
    ''' The numeric value doubles as the slot index into garrListAreaCode, so each country's
    ''' area-code list lives in a fixed slot.
    ''' </summary>
    Friend Enum enumCountry
        DE = 0
        AT = 1
        CH = 2
        FR = 3
        DK = 4
        SE = 5
        FN = 6
        NL = 7
        NO = 8
        IT = 9
        HU = 10
        SK = 11
        GR = 12
    End Enum

    ''' <summary>
    ''' GetContact compares its integer FormatResultData argument against these values, so callers
    ''' pass 0, 1 or 2. Any other number gives an empty body.
    ''' </summary>
    Private Enum enumFormat
        XML = 0
        CommaSeparated = 1
        CommaSeparatedWithQuotes = 2
    End Enum


    ''' <summary>
    ''' Passed unchanged to clsNavigate.StartNavigate along with the URL list. GetContact maps each
    ''' supported domain to one or more of these values.
    ''' </summary>
    Public Enum enumTelProvider
        HEROLD = 0
        DASTELEFONBUCH = 1
        DASSCHNELLE = 2
        TEL_SEARCH_CH = 3
        FR118218 = 4
        DK_ENIRO = 5
        SE_GULASIDORNA = 6
        SE_PERNONER = 7
        FN_ALAND = 8
        NL_DETELFOONGIDS = 9
        NO_1881 = 10
        IT_PRONTOIT = 11
        HU_TELEFONKONYV = 12
        SK_ZLATESTRANKY = 13
        GR_WHITEPAGES = 14
    End Enum

    ''' <summary>
    ''' Folder prefix used for the area-code files. It is joined directly to the file name, so it
    ''' needs a trailing separator; when empty, the files resolve against the process's current
    ''' directory.
    ''' </summary>
    Public appPathData As String = ""
    ''' <summary>
    ''' Filled by GetLicenseParameter with entries of the form "XX +nn" separated by "/".
    ''' </summary>
    Private gCountryListCommaSeparated As String = ""
    Private Settings As New clsSettings
    ''' <summary>
    ''' AppDomain.BaseDirectory normally ends with a directory separator, which is why CC_TLD.TXT is
    ''' appended with no separator of its own.
    ''' </summary>
    Private appPath As String = AppDomain.CurrentDomain.BaseDirectory
    Private gDataReceived As New clsDataReceived

    ''' <summary>
    ''' Country plans in file order, shared by every lookup on this instance. Because prefix
    ''' matching takes the first hit, the order of lines in CC_TLD.TXT decides which plan wins.
    ''' </summary>
    Friend garrListAreaCodeDomains As New ArrayList
    ''' <summary>
    ''' One ArrayList per enumCountry slot, indexes 0 to 100. A slot stays Nothing until GetContact
    ''' first needs that country's area codes.
    ''' </summary>
    Friend garrListAreaCode(100) As ArrayList

    ''' <summary>
    ''' Returns the supported country list with a leading comma, for example ",AT +43/CH +41/...".
    ''' An item split off at "/" can be passed straight to GetContact, because GetContact keeps only
    ''' the text before the first space.
    ''' </summary>
    Public Function GetLicenseParameter() As String
        GetLicenseParameter = ""
        Dim strReturn As String = ""
        Try
            gCountryListCommaSeparated = "AT +43/CH +41/DE +49/DK +45/FN +358/FR +33/GR +30/HU +36/IT +39/NL +31/NO +47/SE +46/SK +421"
            strReturn = "," & gCountryListCommaSeparated
        Catch
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Runs one lookup and returns the formatted contacts. It returns an error text for input that
    ''' is neither a name nor a phone number, "Empty" when the provider wait timed out, and "No
    ''' Response" when an exception escapes before a result is set. FormatResultData selects XML
    ''' (0), plain CSV (1) or quoted CSV (2). Proxy credentials are handed to the navigation object.
    ''' </summary>
    Public Function GetContact(ByVal NameOrNumberCoded As String, _
                                ByVal FormatResultData As Integer, _
                                ByVal CountryCode As String, _
                                ByVal CredentialsProxy As System.Net.NetworkCredential _
                                ) As String

        'HELP-TOPIC 101
        GetContact = "No Response"
        Dim nav As clsNavigate = Nothing
        Dim arrContactInfoFinal(100) As String
        Dim arrContacts As ArrayList = New ArrayList
        Dim strURL As String = ""
        ' CSV settings used by the two comma-separated formats further down.
        Dim strCSV_Separator As String = ","
        Dim strCSV_FieldDelimiter As String = """"
        Dim arrURLs As New ArrayList
        Dim oContact As clsNavigate.clsContact 'CONTACT_INFO
        Dim arrProvider As New ArrayList
        Dim enumDefaultCountry As enumCountry = enumCountry.DE
        Dim Provider As enumTelProvider
        Dim tmrStart As Double
        Dim AddressType As enumAddressType
        Dim NumberPartsRemovedFromNumber As clsPhoneNumber
        Dim LogData As New clsLogData
        Dim Country As clsNumberPlan = Nothing
        Dim strName As String = ""
        Dim strNumber As String = ""
        Dim strCountryCode As String = ""
        Dim strCountryCodePrefernce As String = ""
        Dim bolIsNumber As Boolean
        Dim arrTemp() As String
        Dim strTLD As String = "DE"
        Dim strTemp As String
        Try

            strNumber = NameOrNumberCoded
            Try
                strTemp = ""
                ' Keeps only the first space-separated token, so "AT +43" becomes "AT"; an empty
                ' argument yields "".
                arrTemp = Split(CountryCode, " ")
                CountryCode = arrTemp(0)
            Catch
            End Try

            'Save Data Received
            Try
                gDataReceived.NameOrNumber = strNumber
                gDataReceived.FormatResultData = FormatResultData
                gDataReceived.CountryCode = CountryCode
            Catch
            End Try

            ' This loop runs at most once, ending at the Exit Do after the result is built. It
            ' exists so an unusable input can jump straight to the error check below.
            Do While LogData.Errtext.Length = 0

                'Load Arrays for country codes and area codes
                read_CountryCodesAndTopLevelDomains()

                ' The plan list is loaded just before this block and only read from disk while it
                ' is still empty. Any argument that is not exactly two characters falls back to
                ' "DE"; for example, "A" and "AUT" both search German directories.
                Try
                    Try
                        CountryCode = CountryCode.ToUpper
                        If CountryCode.Length = 2 Then
                            strTLD = CountryCode
                        Else
                            strTLD = "DE"
                        End If
                    Catch
                        strTLD = "DE"
                    End Try

                    ' Names go to the providers exactly as given. Phone numbers are cleaned, and
                    ' possibly converted to national form, in the branch below.
                    strCountryCodePrefernce = strNumber

                    ' getAddresstype classifies the raw input, separators included, because it
                    ' ignores spaces, hyphens and slashes itself.
                    AddressType = getAddresstype(strNumber)
                    Select Case AddressType
                        Case enumAddressType.Name
                            bolIsNumber = False

                        Case enumAddressType.Phonenumber
                            bolIsNumber = True
                            ' "+49 30/123-45" becomes "+493012345". The prefix test in
                            ' getCountryCodeFromNumber only works once the separators are gone.
                            strCountryCodePrefernce = cleanPhoneNumber(strNumber) ' remove separators
                            Country = getCountryCodeFromNumber(strCountryCodePrefernce)
                            If Country Is Nothing = False Then
                                ' An international prefix overrides the caller's country argument.
                                ' "+41..." searches the CH provider even if CountryCode was "DE".
                                strTLD = Country.TopLevelDomain.ToUpper ' take Countrycode only from number
                                ' Converts the number to national form using the same first-match
                                ' plan, so with a "+49" plan whose national prefix is "0",
                                ' "+493012345" becomes "03012345". Numbers without "+" or "00"
                                ' keep their cleaned form and the caller's domain.
                                strCountryCodePrefernce = CountryCodeRemove(strCountryCodePrefernce)
                            End If

                        Case Else
                            ' Reached for IPAddress, URI and Undefined. Exit Do skips the provider
                            ' loop, and the check after the loop returns this text.
                            LogData.Errtext = "Err: The NameOrNumber field neither contains a name or a phone number"
                            Exit Do
                    End Select

                    ' Looks up the dialling code for the chosen domain; it is stamped onto every
                    ' returned contact. The result is "" when the domain is not in CC_TLD.TXT.
                    strCountryCode = getCountryCodeFromDomain(strTLD)
                    ' A domain not listed here adds no provider, so the loop below does nothing,
                    ' and the reply holds only the XML wrapper, or is empty for CSV.
                    Select Case strTLD
                        Case "DE"
                            arrProvider.Add(enumTelProvider.DASTELEFONBUCH)
                            enumDefaultCountry = enumCountry.DE
                        Case "AT"
                            enumDefaultCountry = enumCountry.AT
                            arrProvider.Add(enumTelProvider.DASSCHNELLE)
                            arrProvider.Add(enumTelProvider.HEROLD)
                        Case "CH"
                            enumDefaultCountry = enumCountry.CH
                            arrProvider.Add(enumTelProvider.TEL_SEARCH_CH)
                        Case "FR"
                            enumDefaultCountry = enumCountry.FR
                            arrProvider.Add(enumTelProvider.FR118218)
                        Case "DK"
                            enumDefaultCountry = enumCountry.DK
                            arrProvider.Add(enumTelProvider.DK_ENIRO)
                        Case "SE"
                            enumDefaultCountry = enumCountry.SE
                            arrProvider.Add(enumTelProvider.SE_GULASIDORNA)
                        Case "FN"
                            enumDefaultCountry = enumCountry.FN
                            arrProvider.Add(enumTelProvider.FN_ALAND)
                        Case "NL"
                            enumDefaultCountry = enumCountry.NL
                            arrProvider.Add(enumTelProvider.NL_DETELFOONGIDS)
                        Case "NO"
                            enumDefaultCountry = enumCountry.NO
                            arrProvider.Add(enumTelProvider.NO_1881)
                        Case "IT"
                            enumDefaultCountry = enumCountry.IT
                            arrProvider.Add(enumTelProvider.IT_PRONTOIT)
                        Case "HU"
                            enumDefaultCountry = enumCountry.HU
                            arrProvider.Add(enumTelProvider.HU_TELEFONKONYV)
                        Case "SK"
                            enumDefaultCountry = enumCountry.SK
                            arrProvider.Add(enumTelProvider.SK_ZLATESTRANKY)
                        Case "GR"
                            enumDefaultCountry = enumCountry.GR
                            arrProvider.Add(enumTelProvider.GR_WHITEPAGES)
                    End Select

                    'Create Navigation object communicate via threads
                    'and communicate via API in the background
                    Try
                        ' A single navigation object serves all providers in this lookup, and it
                        ' receives the proxy credentials and a reference back to this instance
                        ' before any search starts.
                        nav = New clsNavigate
                        nav.CredentialsProxy = CredentialsProxy
                        nav.PPL = Me
                    Catch
                    End Try

                    Dim strSearchTerm As String = strCountryCodePrefernce
                    ' Providers run in the order they were added. arrContacts is shared across
                    ' iterations, and the loop leaves as soon as it holds any entry.
                    For Each Provider In arrProvider

                        arrURLs.Clear()
                        ' Each provider encodes the search text from the one given, not from the
                        ' previous provider's form of it.
                        strCountryCodePrefernce = strSearchTerm

                        Select Case Provider
                            Case enumTelProvider.DASTELEFONBUCH

                                ' The DE provider gets the term URL-encoded with the system
                                ' default ANSI code page, while both AT providers use UTF-8.
                                strCountryCodePrefernce = HttpUtility.UrlEncode(strCountryCodePrefernce, System.Text.Encoding.Default)
                                If bolIsNumber = False Then
                                    strURL = "http://www.telefonbuch.de/?sp=0&aktion=23&kw=NAME&ort=&s=a10000&stype=S&la=de&taoid=&cmd=search&ort_ok=0&vert_ok=0&x=15&y=5&reccount=100"
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                Else ' phone
                                    strURL = "http://www.telefonbuch.de/?sp=0&aktion=23&kw=CALLER&ort=&s=a10000&stype=S&la=de&taoid=&cmd=search&ort_ok=0&vert_ok=0&x=15&y=5"
                                    strURL = strURL.Replace("CALLER", strCountryCodePrefernce)
                                End If

                                arrURLs.Add(strURL)

                            Case enumTelProvider.DASSCHNELLE
                                ' HEROLD runs next for AT only when this provider finds nothing.
                                strCountryCodePrefernce = HttpUtility.UrlEncode(strCountryCodePrefernce, System.Text.Encoding.UTF8)
                                If bolIsNumber = False Then
                                    strURL = "http://www.dasschnelle.at/index.php?pc=tb&was=&telnummer=&brows=&suchmaske=_einfach&aktion=suchetb&loga=&selsort=&posi=posi_1&AktuelleSeite=0&blaettern=&karte=nichtanzeigen&wen=NAME&geowahl=ort&wo="
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                Else ' phone
                                    strURL = "http://www.dasschnelle.at/index.php?pc=in&suchmaske=_einfach&aktion=suchein&loga=&selsort=&posi=posi_1&AktuelleSeite=0&blaettern=_einfach&wen=&was=&wo=&karte=nichtanzeigen&telnummer=CALLER"
                                    strURL = strURL.Replace("CALLER", strCountryCodePrefernce)
                                End If
                                arrURLs.Add(strURL)


                            Case enumTelProvider.HEROLD
                                ' The HEROLD search also URL-encodes with UTF-8. It starts from
                                ' the restored original term, not from the form encoded for the
                                ' previous provider.
                                strCountryCodePrefernce = HttpUtility.UrlEncode(strCountryCodePrefernce, System.Text.Encoding.UTF8)
                                If bolIsNumber = False Then
                                    strURL = "http://www.herold.at/servlet/at.herold.sp.servlet.SPWPSearchServlet?ssd=AH7_12093304690900222?context=WP&sd=AH7_12093304690900107&rd=&regkey=&searchmask=2&lastname=NAME&headword=&street=&firstname=&searchregion=&phone="
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                Else ' phone
                                    strURL = "http://www.herold.at/servlet/at.herold.sp.servlet.SPYPSearchServlet?ssd=AH7_12092374966020107?YP&sd=AH7_12092374966020107&rd=GSO_1&regkey=&searchmask=2&fm1=&fm3=&fm4=&fm2=&searchregion=&phone=CALLER"
                                    strURL = strURL.Replace("CALLER", strCountryCodePrefernce)
                                End If
                                arrURLs.Add(strURL)


                            Case enumTelProvider.TEL_SEARCH_CH
                                ' From here on, providers (except the Greek number path) insert
                                ' the term into the URL without URL encoding, so spaces or "&" in
                                ' a name reach the query string unchanged.
                                If bolIsNumber = False Then
                                    strURL = "http://tel.search.ch/result.mobile.html?iquery=NAME"
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                Else ' phone
                                    strURL = "http://tel.search.ch/result.mobile.html?iquery=CALLER"
                                    strURL = strURL.Replace("CALLER", strCountryCodePrefernce)
                                End If

                                arrURLs.Add(strURL)


                            Case enumTelProvider.FR118218
                                If bolIsNumber = False Then
                                    strURL = "http://www.118218.fr/recherche/?q=NAME&locality=&rewritedLocality=&b=0&typ=r&st=B"
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                Else
                                    strURL = "http://www.118218.fr/recherche/?q=CALLER&locality=&rewritedLocality=&b=0&typ=r&st=B"
                                    strURL = strURL.Replace("CALLER", strCountryCodePrefernce)
                                End If
                                arrURLs.Add(strURL)


                            Case enumTelProvider.DK_ENIRO
                                If bolIsNumber = False Then
                                    strURL = "http://www.krak.dk/query?what=wp&search_word=NAME&geo_area="
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                Else
                                    strURL = "http://person.eniro.dk/query?what=wp&search_word=CALLER"
                                    strURL = strURL.Replace("CALLER", strCountryCodePrefernce)
                                End If
                                arrURLs.Add(strURL)

                            Case enumTelProvider.SE_GULASIDORNA
                                If bolIsNumber = False Then
                                    strURL = "http://gulasidorna.eniro.se/query?what=cs&search_word=NAME"
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                Else
                                    strURL = "http://gulasidorna.eniro.se/query?what=cs&search_word=CALLER"
                                    strURL = strURL.Replace("CALLER", strCountryCodePrefernce)
                                End If
                                arrURLs.Add(strURL)

                            Case enumTelProvider.SE_PERNONER
                                If bolIsNumber = False Then
                                    strURL = "http://personer.eniro.se/query?what=wp&search_word=NAME"
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                Else
                                    strURL = "http://personer.eniro.se/query?what=wp&search_word=CALLER"
                                    strURL = strURL.Replace("CALLER", strCountryCodePrefernce)
                                End If
                                arrURLs.Add(strURL)


                            Case enumTelProvider.FN_ALAND
                                If bolIsNumber = False Then
                                    strURL = "http://www.aland.com/en/search/NAME/7"
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                Else
                                    strURL = "http://www.aland.com/en/search/CALLER/7"
                                    strURL = strURL.Replace("CALLER", strCountryCodePrefernce)
                                End If
                                arrURLs.Add(strURL)

                            Case enumTelProvider.NL_DETELFOONGIDS
                                If bolIsNumber = False Then
                                    strURL = "http://en.detelefoongids.nl/search/-/w-NAME"
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                Else
                                    strURL = "http://en.detelefoongids.nl/search/-/w-CALLER"
                                    strURL = strURL.Replace("CALLER", strCountryCodePrefernce)
                                End If
                                arrURLs.Add(strURL)


                            Case enumTelProvider.NO_1881
                                If bolIsNumber = False Then
                                    strURL = "http://www.1881.no/Multi/?Query=NAME"
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                Else
                                    strURL = "http://www.1881.no/Multi/?Query=CALLER"
                                    strURL = strURL.Replace("CALLER", strCountryCodePrefernce)
                                End If
                                arrURLs.Add(strURL)

                            Case enumTelProvider.IT_PRONTOIT
                                If bolIsNumber = False Then
                                    strURL = "http://www.pronto.it/?q=NAME"
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                Else
                                    strURL = "http://www.pronto.it/?q=CALLER"
                                    strURL = strURL.Replace("CALLER", strCountryCodePrefernce)
                                End If
                                arrURLs.Add(strURL)

                            Case enumTelProvider.HU_TELEFONKONYV

                                If bolIsNumber = False Then
                                    ' Name searches query two HU endpoints, the person search and
                                    ' the service search, and both URLs go to the navigation
                                    ' object in one list.
                                    strURL = "http://www.telefonkonyv.hu/kereses.jspv?who=NAME&whoWhere=&pageSize=10&activeTab=personSearch&searchType=simpleSearch&searchPresentation=textSearch"

                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                    arrURLs.Add(strURL)

                                    strURL = "http://www.telefonkonyv.hu/kereses.jspv?what=NAME&where=&pageSize=10&activeTab=serviceSearch&searchType=simpleSearch&searchPresentation=textSearch"
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                    arrURLs.Add(strURL)
                                Else
                                    ' The HU area-code list is loaded once per instance. The slot
                                    ' is created before reading, so a missing or unreadable file
                                    ' leaves it empty and it is not retried on later calls.
                                    If garrListAreaCode(enumDefaultCountry) Is Nothing Then
                                        garrListAreaCode(enumDefaultCountry) = New ArrayList
                                        read_areacode("PPL_Areacodes_" & strTLD & ".txt", enumDefaultCountry)
                                    End If

                                    ' Number searches need the area code and local part as
                                    ' separate query values. A number that matches no known area
                                    ' code adds no URL, and the navigation object then gets an
                                    ' empty list.
                                    NumberPartsRemovedFromNumber = getPhoneNumberSplitted(strCountryCodePrefernce, enumDefaultCountry)
                                    strURL = "http://www.telefonkonyv.hu/kereses.jspv?where=Magyarorsz%C3%A1g&areaCode=AREASTRAIGHT&phoneNumber=LOCALNUMBER&county=&district=---&filter=&pageSize=10&activeTab=phoneSearch&searchType=simpleSearch&searchPresentation=textSearch"
                                    If NumberPartsRemovedFromNumber Is Nothing = False Then
                                        strURL = strURL.Replace("LOCALNUMBER", NumberPartsRemovedFromNumber.LocalNumber)
                                        strURL = strURL.Replace("AREASTRAIGHT", NumberPartsRemovedFromNumber.AreacodeStraight)
                                        arrURLs.Add(strURL)
                                    End If

                                End If

                            Case enumTelProvider.SK_ZLATESTRANKY
                                If bolIsNumber = False Then
                                    ' Slovak searches always send two URLs, a people search and a
                                    ' business search, whether the term is a name or a number.
                                    strURL = "http://en.zlatestranky.sk/people/-/NAME/1/"
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                    arrURLs.Add(strURL)

                                    strURL = "http://en.zlatestranky.sk/businesses/-/q_NAME/1/"
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                    arrURLs.Add(strURL)
                                Else
                                    strURL = "http://en.zlatestranky.sk/people/-/CALLER/1/"
                                    strURL = strURL.Replace("CALLER", strCountryCodePrefernce)
                                    arrURLs.Add(strURL)

                                    strURL = "http://en.zlatestranky.sk/businesses/-/q_CALLER/1/"
                                    strURL = strURL.Replace("CALLER", strCountryCodePrefernce)
                                    arrURLs.Add(strURL)
                                End If

                            Case enumTelProvider.GR_WHITEPAGES
                                'wrong encoding


                                If bolIsNumber = False Then
                                    ' The "POST:" marker is kept as part of the URL text handed to
                                    ' clsNavigate. Only the surname or phone field is filled in;
                                    ' the other form fields stay fixed.
                                    strURL = "POST:http://www.whitepages.gr/en/results.aspx?x_nomosid_search=&x_poli2=&x_surname=NAME&x_fname=&x_pname=&x_tel=&x_bigcity=%CE%91%CE%98%CE%97%CE%9D%CE%91&x_daslocality=&x_nomosid=&x_poli=&x_areaen=&x_area=&x_das=&x_area_latin=&Image81.x=0&Image81.y=0"
                                    strURL = strURL.Replace("NAME", strCountryCodePrefernce)
                                Else
                                    strURL = "POST:http://www.whitepages.gr/en/results.aspx?x_nomosid_search=&x_poli2=&x_surname=&x_fname=&x_pname=&x_tel=CALLER&x_bigcity=%CE%91%CE%98%CE%97%CE%9D%CE%91&x_daslocality=&x_nomosid=&x_poli=&x_areaen=&x_area=&x_das=&x_area_latin=&Image81.x=0&Image81.y=0"

                                    Try
                                        ' Removes a leading national prefix. Substring(1) drops
                                        ' exactly one character whatever the prefix's length. When
                                        ' no country was taken from the number, Country is
                                        ' Nothing, the resulting exception is swallowed, and the
                                        ' term stays as is.
                                        If strCountryCodePrefernce.StartsWith(Country.PredigitsNational) Then
                                            strCountryCodePrefernce = strCountryCodePrefernce.Substring(1)
                                        End If
                                    Catch
                                    End Try


                                    strURL = strURL.Replace("CALLER", strCountryCodePrefernce)
                                End If

                                arrURLs.Add(strURL)
                        End Select


                        ' Contacts found for this provider are added to arrContacts; the loop
                        ' below then polls nav.DataReceived for completion.
                        nav.StartNavigate(arrURLs, Provider, arrContacts)

                        ' DateAndTime.Timer counts seconds since midnight, so the wait is about 10
                        ' seconds, polled every 50 ms.
                        tmrStart = DateAndTime.Timer
                        Do While nav.DataReceived = False
                            Threading.Thread.Sleep(50)
                            ' On timeout nav is set to Nothing, which later makes the reply
                            ' "Empty" even if some contacts had already arrived.
                            If DateAndTime.Timer - tmrStart > 10 Then
                                nav = Nothing
                                Exit Do
                            End If
                        Loop

                        ' Later providers are only consulted when everything tried so far found
                        ' nothing; for AT, HEROLD therefore runs only after an empty DASSCHNELLE
                        ' result.
                        If arrContacts.Count > 0 Then
                            Exit For
                        End If


                    Next

                    Dim strConcatenatedResult As New StringBuilder
                    ' nav is Nothing only after a timeout, so "Empty" means the wait ran out, not
                    ' that no one matched.
                    If nav Is Nothing Then
                        strConcatenatedResult.Append("Empty")
                    Else

                        'Write first line
                        Select Case FormatResultData
                            Case enumFormat.XML
                                strConcatenatedResult.Append("<XML>")
                        End Select

                        For Each oContact In arrContacts

                            ' Every contact's Domain and CountryCode are overwritten with the
                            ' values chosen for this lookup, whatever the provider reported.
                            oContact.CountryCode = strCountryCode
                            oContact.Domain = strTLD
                            Select Case FormatResultData

                                Case enumFormat.XML
                                    strConcatenatedResult.Append("<CONTACT>")
                                    ' FormatForXML escapes markup characters in each field, so a
                                    ' name like "A & B" is written as "A &amp; B" inside <NAME>.
                                    strConcatenatedResult.Append("<NAME>" & FormatForXML(oContact.NameTotal) & "</NAME>")
                                    strConcatenatedResult.Append("<PHONE>" & FormatForXML(oContact.Phone) & "</PHONE>")
                                    strConcatenatedResult.Append("<ADDRESS>" & FormatForXML(oContact.AddressTotal) & "</ADDRESS>")
                                    strConcatenatedResult.Append("<DOMAIN>" & FormatForXML(oContact.Domain) & "</DOMAIN>")
                                    strConcatenatedResult.Append("<COUNTRYCODE>" & FormatForXML(oContact.CountryCode) & "</COUNTRYCODE>")
                                    strConcatenatedResult.Append("</CONTACT>")

                                Case enumFormat.CommaSeparated
                                    ' Commas inside fields become semicolons so each line splits
                                    ' into exactly five fields: "Meier, Hans" with phone "030 1"
                                    ' and address "Berlin" gives "Meier; Hans,030 1,Berlin,DE,"
                                    ' followed by the country code.
                                    strConcatenatedResult.AppendLine(oContact.NameTotal.Replace(",", ";") & _
                                                                strCSV_Separator & _
                                                                oContact.Phone.Replace(",", ";") & _
                                                                strCSV_Separator & _
                                                                oContact.AddressTotal.Replace(",", ";") & _
                                                                strCSV_Separator & _
                                                                oContact.Domain.Replace(",", ";") & _
                                                                strCSV_Separator & _
                                                                oContact.CountryCode.Replace(",", ";"))

                                Case enumFormat.CommaSeparatedWithQuotes
                                    ' The quoted variant keeps commas inside fields and wraps each
                                    ' of the five fields in double quotes, one contact per line.
                                    strConcatenatedResult.AppendLine(strCSV_FieldDelimiter & oContact.NameTotal & _
                                                                    strCSV_FieldDelimiter & strCSV_Separator & _
                                                                    strCSV_FieldDelimiter & oContact.Phone & _
                                                                    strCSV_FieldDelimiter & strCSV_Separator & _
                                                                    strCSV_FieldDelimiter & oContact.AddressTotal & _
                                                                    strCSV_FieldDelimiter & strCSV_Separator & _
                                                                    strCSV_FieldDelimiter & oContact.Domain & _
                                                                    strCSV_FieldDelimiter & strCSV_Separator & _
                                                                    strCSV_FieldDelimiter & oContact.CountryCode & _
                                                                    strCSV_FieldDelimiter)

                            End Select
                        Next

                        'Write last line

                        Select Case FormatResultData
                            Case enumFormat.XML
                                strConcatenatedResult.Append("</XML>")
                        End Select

                    End If

                    ' An exception anywhere inside this block is swallowed and leaves GetContact
                    ' at its earlier value, normally "No Response".
                    GetContact = strConcatenatedResult.ToString
                Catch
                End Try

                Exit Do
            Loop

            Try
                ' An error text set during classification replaces any result built so far.
                If LogData.Errtext.Length > 0 Then
                    GetContact = LogData.Errtext
                End If
            Catch
            End Try
        Catch
        End Try

    End Function



    ''' <summary>
    ''' Classifies an input by character counts and shape, in this order: phone number, IPv4
    ''' address, URI, name, otherwise Undefined. Here letters counts dialable characters and digits
    ''' counts every other non-separator character. For example, "+49 30 123" has digits = 0 and is
    ''' a phone number, while "Meier" has digits = 5 and letters = 0 and is a name.
    ''' </summary>
    Friend Shared Function getAddresstype(ByVal address As String) As enumAddressType


        Dim letters As Integer = 0
        Dim digits As Integer = 0
        Dim block As Integer
        Dim bolIsNumber As Boolean
        Dim arrTemp() As String

        Dim Char_ As Char

        Try

            address = address.Trim
            bolIsNumber = False

            ' Only uppercase "P" is dialable; a lowercase "p" counts as an other character.
            For Each Char_ In address.ToCharArray

                'Count the number of digits and letters
                Select Case Char_

                    'Dialable characters
                    Case "#"c, "*"c, "+"c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "P"c
                        ' Dialable characters are digits, "#", "*", "+" and "P".
                        letters += 1

                    'Separators are not counted
                    Case " "c, "-"c, "/"c, "\"c

                    Case Else   'Any other char at all:
                        digits += 1
                End Select
            Next

            'Only dialable characters and separators: phone number
            If digits = 0 Then
                ' An input made only of separators, including an empty or all-space one, also
                ' counts as a phone number because digits is still 0.
                Return enumAddressType.Phonenumber
            End If


            'Examine if number corresponds to an IP-Address
            bolIsNumber = False
            ' For the IP test the input must split into exactly four dot-separated blocks.
            arrTemp = address.Split("."c)
            If UBound(arrTemp) <> 3 Then
                bolIsNumber = True
            Else
                For block = 0 To 3
                    If (Val(arrTemp(block)) > 0 And Val(arrTemp(block)) <= 256) Or arrTemp(block) = "0" Then

                    Else
                        bolIsNumber = True
                    End If
                Next
            End If
            If bolIsNumber = False Then
                Return enumAddressType.IPAddress
            End If

            'Examine if number corresponds to an URI
            bolIsNumber = False
            ' Returns URI only when the text contains exactly two "@" characters, since that gives
            ' three parts and UBound 2.
            arrTemp = address.Split("@"c)
            If UBound(arrTemp) <> 2 Then
                bolIsNumber = True
            End If
            If bolIsNumber = False Then
                Return enumAddressType.URI
            End If

            ' Name needs other characters to exceed 1.5 times the dialable ones. "Hans 12" has
            ' digits = 4 and letters = 2, and 8 > 6 gives Name; "ab1234" has 4 > 12 false and is
            ' Undefined.
            If digits * 2 > letters * 3 Then
                Return enumAddressType.Name
            End If

        Catch
        End Try

        ' Also the result when trimming or splitting throws, for example on a Nothing input.
        Return enumAddressType.Undefined
    End Function


    ''' <summary>
    ''' Removes the four separator characters that getAddresstype ignores (space, "-", "/" and "\"),
    ''' leaving dots and brackets in place.
    ''' </summary>
    Private Function cleanPhoneNumber(ByVal strPhone As String) As String
        cleanPhoneNumber = strPhone
        Try
            cleanPhoneNumber = cleanPhoneNumber.Replace(" ", "")
            cleanPhoneNumber = cleanPhoneNumber.Replace("-", "")
            cleanPhoneNumber = cleanPhoneNumber.Replace("/", "")
            cleanPhoneNumber = cleanPhoneNumber.Replace("\", "")
        Catch
        End Try
    End Function


    ''' <summary>
    ''' Loads CC_TLD.TXT from the application folder into garrListAreaCodeDomains, one plan per
    ''' line. It does nothing once the list holds any entry, so the file is read at most once per
    ''' instance unless the first read yields nothing.
    ''' </summary>
    Friend Sub read_CountryCodesAndTopLevelDomains()

        Dim myReader As StreamReader
        Dim pstrFilePath As String
        Dim pstrLine As String
        Dim strCSV_FieldDelimiter As String
        Dim ex As Exception
        Dim retval As String = ""
        Dim arrNumberPlan() As String
        Dim NumberPlan As clsNumberPlan

        Try

            ' An empty list here is treated as "not loaded yet". A missing file or one without
            ' usable lines is therefore re-read on every call.
            If garrListAreaCodeDomains.Count > 0 Then
                Exit Sub
            End If


            pstrFilePath = appPath & "CC_TLD.TXT"

            Try
                myReader = New StreamReader(pstrFilePath, System.Text.Encoding.Default, True)
            Catch ex
                Exit Sub
            End Try

            pstrLine = ""
            garrListAreaCodeDomains.Clear()

            ' pstrLine starts as "" so the loop runs at least once; it ends when ReadLine returns
            ' Nothing at end of file.
            Do While pstrLine Is Nothing = False

                'Read line
                pstrLine = myReader.ReadLine

                If pstrLine Is Nothing = False Then
                    pstrLine = Trim(pstrLine)
                    strCSV_FieldDelimiter = ","
                    ' A semicolon anywhere in the line makes ";" the delimiter; otherwise "," is
                    ' used.
                    If InStr(pstrLine, ",") <> 0 Then strCSV_FieldDelimiter = ","
                    If InStr(pstrLine, ";") <> 0 Then strCSV_FieldDelimiter = ";"

                    ' Skips lines starting with ";", lines starting with "REM" in any case, and
                    ' blank lines.
                    If Left(pstrLine, 1) = ";" _
                        Or UCase(Left(pstrLine, 3)) = "REM" _
                        Or Len(Trim(pstrLine)) = 0 Then

                    Else
                        Try
                            arrNumberPlan = Split(pstrLine, strCSV_FieldDelimiter)
                            NumberPlan = New clsNumberPlan
                            ' Defaults fill in missing trailing fields: "Germany;DE;+49" becomes
                            ' TLD "DE", code "+49" and national prefix "0", while a one-field line
                            ' keeps "xxx" for both TLD and code.
                            NumberPlan.PredigitsNational = "0"
                            NumberPlan.CountryCode = "xxx"
                            NumberPlan.Name = "xxx"
                            NumberPlan.TopLevelDomain = "xxx"
                            NumberPlan.Name = arrNumberPlan(0)
                            If UBound(arrNumberPlan) > 0 Then NumberPlan.TopLevelDomain = arrNumberPlan(1)
                            If UBound(arrNumberPlan) > 1 Then NumberPlan.CountryCode = arrNumberPlan(2)
                            If UBound(arrNumberPlan) > 2 Then NumberPlan.PredigitsNational = arrNumberPlan(3)
                            garrListAreaCodeDomains.Add(NumberPlan)
                        Catch
                        End Try
                    End If
                End If
            Loop

            myReader.Close()

        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Returns the first plan whose CountryCode is a prefix of the number after a leading "00"
    ''' becomes "+"; "0049301" is tested as "+49301". Numbers without "+" or "00", and numbers that
    ''' match no plan, give Nothing.
    ''' </summary>
    Private Function getCountryCodeFromNumber(ByVal strNumber As String) As clsNumberPlan

        Try
            If strNumber Is Nothing = True Then
                Return Nothing
            End If

            strNumber = strNumber.Trim
            If strNumber.StartsWith("00") Then
                Try
                    strNumber = "+" & strNumber.Substring("00".Length)
                Catch
                End Try
            End If

            ' Because the number now starts with "+", only plan codes written with a leading "+"
            ' can match it.
            If strNumber.StartsWith("+") = False Then
                Return Nothing
            End If

            If garrListAreaCodeDomains.Count = 0 Then
                read_CountryCodesAndTopLevelDomains()
            End If

            If garrListAreaCodeDomains.Count > 0 Then
                Dim NumberPlan As clsNumberPlan
                For Each NumberPlan In garrListAreaCodeDomains
                    ' The first plan in file order wins, so if a code like "+3" came before
                    ' "+358", a Finnish number would match the shorter code.
                    If strNumber.StartsWith(NumberPlan.CountryCode) Then
                        Return NumberPlan
                    End If
                Next
            End If

        Catch
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Maps a two-letter domain to its dialling code with an exact, case-sensitive comparison.
    ''' GetContact passes an uppercased domain, so the file's TLD column must be uppercase to match;
    ''' no match gives "".
    ''' </summary>
    Friend Function getCountryCodeFromDomain(ByVal Domain As String) As String

        Try
            If garrListAreaCodeDomains.Count = 0 Then
                read_CountryCodesAndTopLevelDomains()
            End If

            If garrListAreaCodeDomains.Count > 0 Then
                Dim NumberPlan As clsNumberPlan
                For Each NumberPlan In garrListAreaCodeDomains
                    If NumberPlan.TopLevelDomain = Domain Then
                        Return NumberPlan.CountryCode
                    End If
                Next
            End If
        Catch
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Replaces the international prefix with the country's national prefix: "+43 1 234" with plan
    ''' "+43" and prefix "0" becomes "01 234". The matched code and domain are returned through the
    ''' ByRef arguments. A number without "+" or "00" comes back unchanged. If no plan matches, the
    ''' trimmed number comes back with "00" turned into "+".
    ''' </summary>
    Private Function CountryCodeRemove(ByVal strNumber As String, _
        Optional ByRef strCountryCodeNumber As String = "", _
        Optional ByRef strCountryCodeDomain As String = "") As String

        CountryCodeRemove = strNumber
        Try
            If CountryCodeRemove Is Nothing = True Then
                Return CountryCodeRemove
            End If

            CountryCodeRemove = CountryCodeRemove.Trim

            If CountryCodeRemove.StartsWith("00") Then
                Try
                    CountryCodeRemove = "+" & CountryCodeRemove.Substring("00".Length)
                Catch
                End Try
            End If

            ' This returns the original argument, untrimmed, rather than the working copy.
            If CountryCodeRemove.StartsWith("+") = False Then
                Return strNumber
            End If

            If garrListAreaCodeDomains.Count = 0 Then
                read_CountryCodesAndTopLevelDomains()
            End If

            If garrListAreaCodeDomains.Count > 0 Then
                Dim NumberPlan As clsNumberPlan
                For Each NumberPlan In garrListAreaCodeDomains
                    ' Walks the plans in the same first-match order as getCountryCodeFromNumber,
                    ' so both functions agree on the country for a given number.
                    If CountryCodeRemove.StartsWith(NumberPlan.CountryCode) Then
                        CountryCodeRemove = CountryCodeRemove.Substring(NumberPlan.CountryCode.Length)
                        CountryCodeRemove = NumberPlan.PredigitsNational & CountryCodeRemove
                        strCountryCodeNumber = NumberPlan.CountryCode
                        strCountryCodeDomain = NumberPlan.TopLevelDomain
                        Return CountryCodeRemove
                    End If
                Next
            End If
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Fills one country's area-code slot from a local file and downloads the file first if it is
    ''' not present under appPathData. Download and read failures are swallowed, and a failed open
    ''' leaves the slot as it was. The caller must have created the slot's ArrayList, because Clear
    ''' is called on it.
    ''' </summary>
    Friend Sub read_areacode(ByVal onlyfilename As String, ByVal eCountry As enumCountry)

        Dim areacode As New clsAreaCode
        Dim arrAreacode() As String
        Dim strCSV_FieldDelimiter As String
        Dim cline As String
        Dim myReader As StreamReader
        Dim ex As Exception
        Dim strFilenameURL As String
        Dim web As WebClient = Nothing
        Dim retval As String = ""

        strFilenameURL = "http://www.vendor-download.example/apps/RemoteAgent/Online/SolvoLioLocator/" & onlyfilename

        Try
            ' The download happens only when the file is missing, so an existing local copy is
            ' never refreshed.
            If System.IO.File.Exists(appPathData & onlyfilename) = False Then
                Try
                    web = New System.Net.WebClient
                    web.DownloadFile(strFilenameURL, appPathData & onlyfilename)
                Catch
                End Try
                Try
                    If web Is Nothing = False Then web.Dispose()
                Catch
                End Try
            End If
        Catch
        End Try

        Try
            Try
                myReader = New StreamReader(appPathData & onlyfilename, System.Text.Encoding.Default, True)
            Catch ex
                Exit Sub
            End Try

            cline = ""
            ' Each load replaces the slot's previous contents rather than adding to them.
            garrListAreaCode(eCountry).Clear()

            Do While cline Is Nothing = False

                'Read line
                cline = myReader.ReadLine

                If cline Is Nothing = False Then
                    cline = Trim(cline)
                    ' A comma anywhere in the line makes "," the delimiter; otherwise fields are
                    ' split on spaces, so "1 Budapest" gives code "1" and name "Budapest".
                    strCSV_FieldDelimiter = " "
                    If InStr(cline, " ") <> 0 Then strCSV_FieldDelimiter = " "
                    If InStr(cline, ",") <> 0 Then strCSV_FieldDelimiter = ","

                    If Left(cline, 1) = ";" _
                        Or UCase(Left(cline, 3)) = "REM" _
                        Or Len(Trim(cline)) = 0 Then

                    Else
                        Try
                            arrAreacode = Split(cline, strCSV_FieldDelimiter)
                            areacode = New clsAreaCode
                            ' An entry with only one field keeps Name as "".
                            areacode.AreaCode = arrAreacode(0)
                            If UBound(arrAreacode) > 0 Then areacode.Name = arrAreacode(1)
                            garrListAreaCode(eCountry).Add(areacode)
                        Catch
                        End Try
                    End If
                End If
            Loop

            myReader.Close()
            myReader.Dispose()

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Splits a national number into area code and local part using the first area-code entry in
    ''' file order that matches. Each code is tried with and without a leading zero. Returns Nothing
    ''' when the list is empty or nothing matches, so getting a result depends on the order of the
    ''' file.
    ''' </summary>
    Private Function getPhoneNumberSplitted(ByVal strNumber As String, ByVal eCountry As enumCountry) As clsPhoneNumber

        Dim strWork As String = ""
        Dim PhoneNumber As New clsPhoneNumber
        Dim areacode As clsAreaCode
        Dim AreacodeWithZero As String = ""
        Dim AreacodeWithoutZero As String = ""

        Try
            strWork = strNumber

            For Each areacode In garrListAreaCode(eCountry)
                Try
                    If areacode.AreaCode.Length > 0 Then
                        ' Normalises each entry into both forms, so the file can list "062" or
                        ' "62" and either way the code is tried as "062" and as "62".
                        If areacode.AreaCode.StartsWith("0") Then
                            AreacodeWithZero = areacode.AreaCode
                            AreacodeWithoutZero = areacode.AreaCode.Substring(1)
                        Else
                            AreacodeWithZero = "0" & areacode.AreaCode
                            AreacodeWithoutZero = areacode.AreaCode
                        End If

                        ' Prefix matching means a short code listed early can capture numbers that
                        ' belong to a longer code listed later.
                        If strWork.StartsWith(AreacodeWithZero) Or strWork.StartsWith(AreacodeWithoutZero) Then

                            PhoneNumber.Areacode = AreacodeWithZero
                            PhoneNumber.AreacodeStraight = AreacodeWithoutZero
                            PhoneNumber.Number = strNumber
                            ' The local part is cut at the length of the zero-prefixed code:
                            ' "0621234" with code "62" gives Areacode "062", AreacodeStraight "62"
                            ' and LocalNumber "1234".
                            PhoneNumber.LocalNumber = strNumber.Substring(PhoneNumber.Areacode.Length)
                            Return PhoneNumber
                        End If
                    End If
                Catch
                End Try
            Next


        Catch
        End Try
        Return Nothing

    End Function


    ''' <summary>
    ''' Uses SecurityElement.Escape to replace the XML special characters &lt;, &gt;, &amp;, quote
    ''' and apostrophe with entity references before a value goes into the XML reply.
    ''' </summary>
    Public Function FormatForXML(ByVal strXML As String) As String
        Return SecurityElement.Escape(strXML)
    End Function

End Class
