' Scrapes contact listings (names, addresses, phone numbers) from the result pages of several
' online phone directories and appends them as clsContact objects to a caller-supplied ArrayList.
' StartNavigate walks a list of URLs, fetches each through getURLContent, and picks a parsing
' branch by the enumTelProvider value. Some branches cut fields out with IndexOf/Substring on
' fixed markers and add contacts directly; others turn the page into a tag/text list with
' getHTMLText or clsMyHTML, walk it, and hand each finished contact to ContactAdd, which builds
' the combined name and address. TakeOnlyText strips tags from cut-out fragments. The request and
' reader fields are shared by all calls on an instance, and DataReceived is set once StartNavigate
' finishes.
Imports System.IO
Imports System.Net
Imports System.Web
Imports System.Text

Public Class clsNavigate

    ''' <summary>
    ''' Completion flag: StartNavigate sets it True at its very end, whether or not parsing
    ''' succeeded, so a caller can poll it; nothing here sets it back to False.
    ''' </summary>
    Public DataReceived As Boolean = False
    Public ResultData As String = ""
    Public PPL As SolvoLioLocatorService = Nothing

    ''' <summary>
    ''' Request, response, reader and writer are instance fields that every getURLContent call
    ''' overwrites, so between calls they hold the objects of the last fetch.
    ''' </summary>
    Private WRQ As System.Net.HttpWebRequest = Nothing
    Private WRP As System.Net.HttpWebResponse = Nothing
    ''' <summary>
    ''' When set, getURLContent assigns it to the credentials of the request's proxy; when Nothing
    ''' the proxy keeps the credentials it already has.
    ''' </summary>
    Public CredentialsProxy As System.Net.NetworkCredential = Nothing
    Private SR As StreamReader
    Private SW As StreamWriter
    ''' <summary>
    ''' getURLContent builds its own NoCacheNoStore policy for each request instead of reading this
    ''' field.
    ''' </summary>
    Private CachePolicy As New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)


    ''' <summary>
    ''' One scraped directory entry. Each branch fills whichever parts its page offers; the Total
    ''' fields are either built by the branch itself or assembled in ContactAdd from
    ''' NameFamily/NameFirst and street, postal code and city.
    ''' </summary>
    Public Class clsContact
        Public NameFirst As String = ""
        Public NameFamily As String = ""
        Public NameTotal As String = ""
        Public Phone As String = ""
        Public AddressTotal As String = ""
        Public AddressStreet As String = ""
        Public AddressCity As String = ""
        Public AddressPostalCode As String = ""

        ''' <summary>
        ''' Set by ContactAdd once the contact is in the list, so later ContactAdd calls with the
        ''' same object skip it; the FN_ALAND branch also sets and clears it to decide whether the
        ''' working contact gets added again.
        ''' </summary>
        Public alreadyadded As Boolean = False

        Public Domain As String = ""
        Public CountryCode As String = ""
        ''' <summary>
        ''' Returns a new contact with the name, phone and address parts and the alreadyadded flag
        ''' copied; Domain and CountryCode stay at their defaults in the copy. FN_ALAND uses it so
        ''' the snapshot it adds is a separate object from the contact it keeps filling.
        ''' </summary>
        Public Function Clone() As clsContact
            Dim CC As New clsContact
            Try
                CC.NameFirst = NameFirst
                CC.NameFamily = NameFamily
                CC.NameTotal = NameTotal
                CC.Phone = Phone
                CC.AddressTotal = AddressTotal
                CC.AddressStreet = AddressStreet
                CC.AddressCity = AddressCity
                CC.AddressPostalCode = AddressPostalCode
                CC.alreadyadded = alreadyadded
            Catch
            End Try
            Return CC
        End Function
    End Class

    ''' <summary>
    ''' Fetches each URL in arrListURL, parses it with the branch for TelProvider and appends
    ''' contacts to arrListContact. Row parsers sit in their own Try, so a row missing a marker
    ''' throws and is dropped; anything failing outside those Trys, such as a missing body tag or a
    ''' non-numeric hit count, jumps to the outer Catch and ends the whole call, so later URLs are
    ''' not fetched. DataReceived is set True afterwards in every case.
    ''' </summary>
    Public Sub StartNavigate(ByVal arrListURL As ArrayList,
                            ByVal TelProvider As SolvoLioLocatorService.enumTelProvider,
                            ByRef arrListContact As ArrayList)

        Dim Prx As New System.Net.WebProxy

        Dim Contact As clsContact
        ' Counts passes of the row loops and is never reset between URLs or pages, so the cap of
        ' intSingleCountPerPageMax applies to the total for the call: once it is above 200, every
        ' later row loop runs one pass and exits.
        Dim intCurrentPage As Integer = 0
        ' Result offset for DASSCHNELLE paging; starts at 0, the Integer default, and grows by 10
        ' per page.
        Dim intSingleCurrentPage As Integer
        ' Checked against intCurrentPage after every pass of the marker-based row loops, whatever
        ' happened inside the pass.
        Dim intSingleCountPerPageMax As Integer = 200
        Dim MaxPage As Integer
        Dim HtmlData As clsHTMLData
        Dim strHTMLDetailed As String
        Dim strHitCountText As String

        Dim I, II, III, IIII As Integer
        Dim CurrentDelimiter As String
        Dim posNextDelimiter As Integer
        Dim strTotal As String
        Dim strZWTotal As String

        Dim strPageControl As String = ""

        Dim HTMLTable As String
        Dim CurrentTable As String
        Dim strAllContacts As String = ""
        Dim CurrentNumberFound As String
        Dim TelProvider_Current As SolvoLioLocatorService.enumTelProvider
        Dim strSplitExperience As String

        ' Set by the DK_ENIRO branch when it falls back to the vcard entry marker; it stays True
        ' for the rest of the call and selects the fn name layout there, and it also gates the
        ' id="card entry marker in HU_TELEFONKONYV.
        Dim newtknFlag As Boolean = False

        ' Only the GR_WHITEPAGES branch creates and reads it.
        Dim mHTML As clsMyHTML

        Try

            ' Each URL is fetched once up front; DASSCHNELLE and HEROLD may fetch further pages
            ' from it. When a fetch fails getURLContent returns an empty string, the first
            ' Substring in the branch throws, and the outer Catch ends the call.
            For Each URL As String In arrListURL
                strAllContacts = getURLContent(URL)
                TelProvider_Current = TelProvider


                ' DASTELEFONBUCH branch: one table row per entry, with the cells found by their
                ' col1 to col4 classes.
                If TelProvider_Current = SolvoLioLocatorService.enumTelProvider.DASTELEFONBUCH Then
                    'hole Name totak
                    I = strAllContacts.IndexOf("<body", StringComparison.OrdinalIgnoreCase)
                    II = strAllContacts.IndexOf("</body", StringComparison.OrdinalIgnoreCase)
                    ' Cuts the page down to the body; throws into the outer Catch if either tag is
                    ' missing.
                    strTotal = strAllContacts.Substring(I, II - I)
                    ' The result table is the first table after the hit-list comment marker, so
                    ' tables earlier in the body are never parsed.
                    I = strTotal.IndexOf("<!-- Treffer Eintraege -->", StringComparison.OrdinalIgnoreCase)
                    strTotal = strTotal.Substring(I)
                    I = strTotal.IndexOf("<table", StringComparison.OrdinalIgnoreCase)
                    strZWTotal = strTotal.Substring(I)
                    II = 0

                    While (True)
                        Try
                            intCurrentPage = intCurrentPage + 1
                            Contact = New clsContact
                            ' Each <tr up to the next </tr is one entry. Setting II to III - 1
                            ' afterwards starts the next search just before this row's </tr, which
                            ' still lies past the current <tr, so the scan always moves forward.
                            II = strZWTotal.IndexOf("<tr", II, StringComparison.OrdinalIgnoreCase)
                            If II = -1 Then
                                Exit While
                            End If
                            III = strZWTotal.IndexOf("</tr", II, StringComparison.OrdinalIgnoreCase)
                            CurrentTable = strZWTotal.Substring(II, III - II)
                            II = III - 1

                            'Extract Name total
                            I = CurrentTable.IndexOf("<td class=""col1"">", StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = CurrentTable.IndexOf("</td", StringComparison.OrdinalIgnoreCase)
                            strTotal = CurrentTable.Substring(I, posNextDelimiter - I)

                            ' The name is the title attribute inside the col1 cell: the text
                            ' between title=" and the next quote, e.g. title="Muster Anna" gives
                            ' Muster Anna.
                            CurrentDelimiter = "title="""
                            I = strTotal.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strTotal.IndexOf("""", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            I = I + CurrentDelimiter.Length
                            Contact.NameTotal = strTotal.Substring(I, posNextDelimiter - I).Trim

                            'Extract Address1
                            CurrentDelimiter = "<td class=""col2"">"
                            ' Each further cell is found by its class marker and read up to its
                            ' </td, searching past the marker so the cell's own end tag is used;
                            ' street and city are only trimmed, while the phone also has its tags
                            ' stripped.
                            I = CurrentTable.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = CurrentTable.IndexOf("</td", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            I = I + CurrentDelimiter.Length
                            Contact.AddressStreet = CurrentTable.Substring(I, posNextDelimiter - I).Trim

                            'Extract Address2
                            CurrentDelimiter = "<td class=""col3"">"
                            I = CurrentTable.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = CurrentTable.IndexOf("</td", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            I = I + CurrentDelimiter.Length
                            Contact.AddressCity = CurrentTable.Substring(I, posNextDelimiter - I).Trim
                            ' AddressTotal is built here because the marker-based branches add
                            ' contacts directly and never pass them through ContactAdd.
                            Contact.AddressTotal = Contact.AddressStreet + " " + Contact.AddressCity

                            'Extract Phone
                            CurrentDelimiter = "<td class=""col4"">"
                            I = CurrentTable.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = CurrentTable.IndexOf("</td", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            I = I + CurrentDelimiter.Length
                            Contact.Phone = CurrentTable.Substring(I, posNextDelimiter - I).Trim
                            Contact.Phone = TakeOnlyText(Contact.Phone)

                            arrListContact.Add(Contact)
                        Catch
                        End Try
                        ' Ends the row loop after the pass that takes intCurrentPage above 200,
                        ' including when a row keeps throwing.
                        If intCurrentPage > intSingleCountPerPageMax Then Exit While
                    End While

                ElseIf TelProvider_Current = SolvoLioLocatorService.enumTelProvider.DASSCHNELLE Then

                    'hole Anzahl von Namen
                    CurrentDelimiter = "<div class=""paging"">"
                    ' The hit count comes from the paging div: its text with tags, the word
                    ' Treffer and line breaks removed, e.g. "35 Treffer" becomes 35. If what
                    ' remains is not a plain number CInt throws and the whole call ends in the
                    ' outer Catch.
                    I = strAllContacts.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                    I = I + CurrentDelimiter.Length
                    CurrentDelimiter = "</div>"
                    posNextDelimiter = strAllContacts.IndexOf(CurrentDelimiter, I, StringComparison.OrdinalIgnoreCase)
                    strHitCountText = strAllContacts.Substring(I, posNextDelimiter - I)
                    strHitCountText = TakeOnlyText(strHitCountText)
                    strHitCountText = strHitCountText.Replace("Treffer", "").Replace(vbCr, "").Replace(vbLf, "").Trim


                    MaxPage = CInt(strHitCountText)

                    ' One pass per result page: the inner loop parses the entries, then the offset
                    ' grows by 10 and the next page is fetched with &AktuelleSeite=offset. With
                    ' MaxPage 35 the pages at offsets 10, 20 and 30 are fetched after the first,
                    ' and 40 ends the loop; offsets above 200 end it as well.
                    While (True)

                        'HTML for Details extrahieren
                        I = strAllContacts.IndexOf("<body", StringComparison.OrdinalIgnoreCase)
                        II = strAllContacts.IndexOf("</body", StringComparison.OrdinalIgnoreCase)
                        strTotal = strAllContacts.Substring(I, II - I)
                        ' Entries start at the ergebnis div; the body before it is ignored.
                        CurrentDelimiter = "<div class=""ergebnis"">"
                        I = strTotal.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                        ' strHTMLDetailed is rebuilt for every fetched page and II restarts at 0,
                        ' so each page is scanned from its first entry.
                        strHTMLDetailed = strTotal.Substring(I)

                        II = 0

                        While (True)
                            Try
                                intCurrentPage = intCurrentPage + 1
                                Contact = New clsContact

                                CurrentDelimiter = "<p class=""name"">"
                                ' Each entry begins at a name paragraph; no further name paragraph
                                ' ends the inner loop for this page.
                                II = strHTMLDetailed.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                                If II = -1 Then
                                    Exit While
                                End If
                                ' The name is everything from the start of the name paragraph to
                                ' its </p>, with tags removed; the next search then starts just
                                ' before that </p>.
                                III = strHTMLDetailed.IndexOf("</p>", II, StringComparison.OrdinalIgnoreCase)

                                'Extract Name total
                                Contact.NameTotal = strHTMLDetailed.Substring(II, III - II)
                                Contact.NameTotal = TakeOnlyText(Contact.NameTotal)
                                II = III - 1

                                'Extract Address1
                                CurrentDelimiter = "<p>"
                                ' The street is the first plain <p> after the name. The following
                                ' fields search for "<p" and then ">", so paragraphs with
                                ' attributes match too.
                                I = strHTMLDetailed.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                                posNextDelimiter = strHTMLDetailed.IndexOf("</p>", I, StringComparison.OrdinalIgnoreCase)
                                I = I + CurrentDelimiter.Length
                                Contact.AddressStreet = strHTMLDetailed.Substring(I, posNextDelimiter - I)
                                Contact.AddressStreet = TakeOnlyText(Contact.AddressStreet)

                                'Extract Address2
                                CurrentDelimiter = "<p"
                                ' City is the next paragraph's text with tags and semicolons
                                ' removed.
                                I = strHTMLDetailed.IndexOf(CurrentDelimiter, I, StringComparison.OrdinalIgnoreCase)
                                I = strHTMLDetailed.IndexOf(">", I, StringComparison.OrdinalIgnoreCase)
                                posNextDelimiter = strHTMLDetailed.IndexOf("</p>", I, StringComparison.OrdinalIgnoreCase)
                                I = I + 1
                                Contact.AddressCity = strHTMLDetailed.Substring(I, posNextDelimiter - I)
                                Contact.AddressCity = TakeOnlyText(Contact.AddressCity)
                                ' Semicolons are dropped from the city text.
                                Contact.AddressCity = Contact.AddressCity.Replace(";", "")

                                'Skip next paragraph
                                CurrentDelimiter = "<p"
                                I = strHTMLDetailed.IndexOf(CurrentDelimiter, I, StringComparison.OrdinalIgnoreCase)
                                I = strHTMLDetailed.IndexOf(">", I, StringComparison.OrdinalIgnoreCase)
                                posNextDelimiter = strHTMLDetailed.IndexOf("</p>", I, StringComparison.OrdinalIgnoreCase)
                                I = I + 1


                                'Extract PostalCode
                                CurrentDelimiter = "<p"
                                I = strHTMLDetailed.IndexOf(CurrentDelimiter, I, StringComparison.OrdinalIgnoreCase)
                                I = strHTMLDetailed.IndexOf(">", I, StringComparison.OrdinalIgnoreCase)
                                posNextDelimiter = strHTMLDetailed.IndexOf("</p>", I, StringComparison.OrdinalIgnoreCase)
                                I = I + 1
                                Contact.AddressPostalCode = strHTMLDetailed.Substring(I, posNextDelimiter - I)
                                ' The label Bezirk: is removed before tags are stripped, leaving
                                ' the postal code or district text.
                                Contact.AddressPostalCode = Contact.AddressPostalCode.Replace("Bezirk:", "")
                                Contact.AddressPostalCode = TakeOnlyText(Contact.AddressPostalCode)


                                ' Another paragraph is stepped over, so the phone search starts
                                ' after it.
                                CurrentDelimiter = "<p"
                                I = strHTMLDetailed.IndexOf(CurrentDelimiter, I, StringComparison.OrdinalIgnoreCase)
                                I = strHTMLDetailed.IndexOf(">", I, StringComparison.OrdinalIgnoreCase)
                                posNextDelimiter = strHTMLDetailed.IndexOf("</p>", I, StringComparison.OrdinalIgnoreCase)
                                I = I + 1

                                ' Joins street, postal code and city with spaces, e.g. Hauptstr.
                                ' 1, 10115 and Berlin give "Hauptstr. 1 10115 Berlin".
                                Contact.AddressTotal = Contact.AddressStreet + " " + Contact.AddressPostalCode + " " + Contact.AddressCity

                                'Extract Phone
                                CurrentDelimiter = "skype:"
                                ' The phone is the text between the colon of the first skype: link
                                ' after that point and the next question mark, e.g.
                                ' skype:0301234567?call gives 0301234567; no tag stripping is
                                ' done.
                                I = strHTMLDetailed.IndexOf(CurrentDelimiter, I, StringComparison.OrdinalIgnoreCase)
                                I = strHTMLDetailed.IndexOf(":", I, StringComparison.OrdinalIgnoreCase)
                                posNextDelimiter = strHTMLDetailed.IndexOf("?", I, StringComparison.OrdinalIgnoreCase)
                                I = I + 1
                                Contact.Phone = strHTMLDetailed.Substring(I, posNextDelimiter - I)

                                arrListContact.Add(Contact)
                            Catch
                            End Try
                            If intCurrentPage > intSingleCountPerPageMax Then Exit While
                        End While

                        intSingleCurrentPage = intSingleCurrentPage + 10
                        If intSingleCurrentPage > MaxPage Then Exit While
                        If intSingleCurrentPage > 200 Then Exit While
                        ' The page parameter is appended with &, which expects URL to already
                        ' carry a query string.
                        strAllContacts = getURLContent(URL + "&AktuelleSeite=" + CStr(intSingleCurrentPage))
                    End While
                ElseIf TelProvider_Current = SolvoLioLocatorService.enumTelProvider.HEROLD Then
                    ' If the page mentions iframe, the first src="..." after it is fetched and
                    ' that page is parsed instead of the outer one.
                    IIII = strAllContacts.IndexOf("iframe", StringComparison.OrdinalIgnoreCase)
                    If IIII <> -1 Then
                        CurrentDelimiter = "src="""
                        IIII = strAllContacts.IndexOf(CurrentDelimiter, IIII, StringComparison.OrdinalIgnoreCase)
                        posNextDelimiter = strAllContacts.IndexOf("""", IIII + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                        IIII = IIII + CurrentDelimiter.Length
                        strSplitExperience = strAllContacts.Substring(IIII, posNextDelimiter - IIII)
                        strAllContacts = getURLContent(strSplitExperience)
                    End If

                    ' Only the first tbody is kept; each <tr inside it is one entry, stepped
                    ' through the same way as in the DASTELEFONBUCH branch.
                    I = strAllContacts.IndexOf("<tbody>", StringComparison.OrdinalIgnoreCase)
                    II = strAllContacts.IndexOf("</tbody>", StringComparison.OrdinalIgnoreCase)
                    strAllContacts = strAllContacts.Substring(I, II - I)

                    II = 0
                    While (True)
                        Try
                            intCurrentPage = intCurrentPage + 1
                            Contact = New clsContact
                            'Extract current table
                            II = strAllContacts.IndexOf("<tr", II, StringComparison.OrdinalIgnoreCase)
                            If II = -1 Then
                                Exit While
                            End If
                            III = strAllContacts.IndexOf("</tr", II, StringComparison.OrdinalIgnoreCase)
                            CurrentNumberFound = strAllContacts.Substring(II, III - II)
                            II = III - 1

                            'extract first table==totalname
                            HTMLTable = CurrentNumberFound
                            ' The name is the h2 text of the row with tags removed.
                            CurrentDelimiter = "<h2>"
                            I = HTMLTable.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = HTMLTable.IndexOf("</h2", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            I = I + CurrentDelimiter.Length
                            Contact.NameTotal = HTMLTable.Substring(I, posNextDelimiter - I)
                            Contact.NameTotal = TakeOnlyText(Contact.NameTotal)

                            'extract second table==totaladdress
                            CurrentDelimiter = "<p>"
                            ' The address is the first <p> of the row with tags removed, stored
                            ' straight into AddressTotal because this layout has no separate
                            ' parts.
                            I = CurrentNumberFound.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = CurrentNumberFound.IndexOf("</p", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            I = I + CurrentDelimiter.Length
                            Contact.AddressTotal = CurrentNumberFound.Substring(I, posNextDelimiter - I)
                            Contact.AddressTotal = TakeOnlyText(Contact.AddressTotal)

                            arrListContact.Add(Contact)

                        Catch

                        End Try
                        If intCurrentPage > intSingleCountPerPageMax Then Exit While
                    End While

                ElseIf TelProvider_Current = SolvoLioLocatorService.enumTelProvider.TEL_SEARCH_CH Then
                    'extract phone all
                    CurrentDelimiter = "<body"
                    ' The body is cut from just after "<body", so the body tag's attributes stay
                    ' at the start of the string.
                    I = strAllContacts.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                    posNextDelimiter = strAllContacts.IndexOf("</body", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                    I = I + CurrentDelimiter.Length
                    strAllContacts = strAllContacts.Substring(I, posNextDelimiter - I)
                    II = 0

                    While (True)
                        Try
                            intCurrentPage = intCurrentPage + 1
                            Contact = New clsContact

                            'extract current phone number
                            CurrentDelimiter = "<div class=""telrecord vcard"">"
                            ' Each entry starts at a telrecord vcard div; the field markers below
                            ' are searched forward through the whole body string from this entry's
                            ' start.
                            II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            If II = -1 Then
                                Exit While
                            End If
                            I = II + CurrentDelimiter.Length

                            'Extract Name total
                            CurrentDelimiter = "class=""fn"
                            ' The fn marker has no closing quote, so class lists that begin with
                            ' fn also match; the name is the text from that tag's > to the next <,
                            ' with tags removed.
                            I = strAllContacts.IndexOf(CurrentDelimiter, I, StringComparison.OrdinalIgnoreCase)
                            CurrentDelimiter = ">"
                            I = strAllContacts.IndexOf(CurrentDelimiter, I, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf("<", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            I = I + CurrentDelimiter.Length
                            Contact.NameTotal = strAllContacts.Substring(I, posNextDelimiter - I)
                            Contact.NameTotal = TakeOnlyText(Contact.NameTotal)


                            'Extract Address1
                            I = posNextDelimiter
                            CurrentDelimiter = "class=""adrgroup street-address"">"
                            ' Street, postal code and city each run from their class marker to the
                            ' next <, so only the first text node after the marker is taken.
                            I = strAllContacts.IndexOf(CurrentDelimiter, I, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf("<", I, StringComparison.OrdinalIgnoreCase)
                            I = I + CurrentDelimiter.Length
                            Contact.AddressStreet = strAllContacts.Substring(I, posNextDelimiter - I)


                            'Extract PostalCode
                            CurrentDelimiter = "class=""postal-code"">"
                            I = strAllContacts.IndexOf(CurrentDelimiter, I, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf("<", I, StringComparison.OrdinalIgnoreCase)
                            I = I + CurrentDelimiter.Length
                            Contact.AddressPostalCode = strAllContacts.Substring(I, posNextDelimiter - I)

                            'Extract City
                            CurrentDelimiter = "class=""locality"">"
                            I = strAllContacts.IndexOf(CurrentDelimiter, I, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf("<", I, StringComparison.OrdinalIgnoreCase)
                            I = I + CurrentDelimiter.Length
                            Contact.AddressCity = strAllContacts.Substring(I, posNextDelimiter - I)

                            Contact.AddressTotal = Contact.AddressStreet + " " + Contact.AddressPostalCode + " " + Contact.AddressCity

                            'Extract Phone
                            CurrentDelimiter = "class=""tel"">"
                            I = strAllContacts.IndexOf(CurrentDelimiter, I, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf("</a", I, StringComparison.OrdinalIgnoreCase)
                            I = I + CurrentDelimiter.Length
                            Contact.Phone = strAllContacts.Substring(I, posNextDelimiter - I)
                            Contact.Phone = TakeOnlyText(Contact.Phone)

                            ' Skips the four characters of </a> so the next entry search starts
                            ' after this phone link.
                            II = posNextDelimiter + 4

                            arrListContact.Add(Contact)
                        Catch
                        End Try
                        If intCurrentPage > intSingleCountPerPageMax Then Exit While
                    End While


                ElseIf TelProvider_Current = SolvoLioLocatorService.enumTelProvider.FR118218 Then
                    'extract phone all
                    CurrentDelimiter = "<body"
                    I = strAllContacts.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                    posNextDelimiter = strAllContacts.IndexOf("</body", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                    strAllContacts = strAllContacts.Substring(I, posNextDelimiter - I)

                    ' The body now starts at 0, so the search goes on right after its tag.
                    II = CurrentDelimiter.Length
                    I = -1

                    While (True)
                        Try
                            intCurrentPage = intCurrentPage + 1
                            Contact = New clsContact

                            'extract current phone number
                            CurrentDelimiter = "<div class=""infosPermanentes"">"
                            ' Each entry begins at an infosPermanentes div; phone, name and
                            ' address are then searched in that order.
                            I = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            If I = -1 Then
                                Exit While
                            End If

                            'Extract Phone
                            II = I + CurrentDelimiter.Length
                            CurrentDelimiter = "<p class=""phoneResultat"">"
                            II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            ' The phone runs from after the marker up to and including the next >,
                            ' then tags are stripped: for <p class="phoneResultat">01 23 45 67
                            ' 89</p> the cut is 01 23 45 67 89</p> and the result 01 23 45 67 89.
                            posNextDelimiter = strAllContacts.IndexOf(">", II + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            II = II + CurrentDelimiter.Length
                            Contact.Phone = strAllContacts.Substring(II, posNextDelimiter + 1 - II)
                            Contact.Phone = TakeOnlyText(Contact.Phone)

                            'Extract Name
                            II = posNextDelimiter
                            CurrentDelimiter = "class=""nomResultat"">"
                            II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf(">", II + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            II = II + CurrentDelimiter.Length
                            ' The name uses the same cut-and-strip; the address below is taken raw
                            ' up to the next <.
                            Contact.NameTotal = strAllContacts.Substring(II, posNextDelimiter + 1 - II)
                            Contact.NameTotal = TakeOnlyText(Contact.NameTotal)


                            'Extract Address
                            II = posNextDelimiter
                            CurrentDelimiter = "class=""adresseResultat"">"
                            II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf("<", II, StringComparison.OrdinalIgnoreCase)
                            II = II + CurrentDelimiter.Length
                            Contact.AddressTotal = strAllContacts.Substring(II, posNextDelimiter - II)

                            ' The next entry search starts just past the end of the address text.
                            II = posNextDelimiter + 1

                            arrListContact.Add(Contact)


                        Catch
                        End Try
                        If intCurrentPage > intSingleCountPerPageMax Then Exit While
                    End While

                ElseIf TelProvider_Current = SolvoLioLocatorService.enumTelProvider.DK_ENIRO Then
                    'extract text from body
                    CurrentDelimiter = "<body"
                    I = strAllContacts.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                    posNextDelimiter = strAllContacts.IndexOf("</body", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                    strAllContacts = strAllContacts.Substring(I, posNextDelimiter - I)
                    ' The body now starts at 0, so the search goes on right after its tag.
                    II = CurrentDelimiter.Length
                    I = -1
                    While (True)
                        Try
                            intCurrentPage = intCurrentPage + 1
                            Contact = New clsContact
                            CurrentDelimiter = "class=""page-nohit lang-da"""
                            ' If the no-hit marker appears anywhere in the body the loop stops
                            ' before adding anything; it is searched from position 0 on every
                            ' pass.
                            I = strAllContacts.IndexOf(CurrentDelimiter, 0, StringComparison.OrdinalIgnoreCase)
                            If I <> -1 Then Exit While
                            CurrentDelimiter = "<div class=""section-left"">"
                            ' Entries use a section-left div; when none is left, the vcard
                            ' section-left form is searched instead and newtknFlag is set whether
                            ' or not that form is found.
                            I = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            If I = -1 Then
                                CurrentDelimiter = "<div class=""vcard section-left"">"
                                I = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                                newtknFlag = True
                            End If
                            If I = -1 Then Exit While


                            'extract current phone number
                            II = I + CurrentDelimiter.Length
                            ' With newtknFlag the name runs from after the fn tag's > to </span>,
                            ' trimmed and stripped. Otherwise it comes from the given-name and
                            ' family-name spans, joined family first, e.g. Berg and Ole give "Berg
                            ' Ole".
                            If newtknFlag = True Then
                                'Extract Name
                                CurrentDelimiter = "class=""fn"
                                II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                                CurrentDelimiter = ">"
                                II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                                posNextDelimiter = strAllContacts.IndexOf("</span>", II, StringComparison.OrdinalIgnoreCase)
                                II = II + CurrentDelimiter.Length
                                Contact.NameTotal = strAllContacts.Substring(II, posNextDelimiter - II)
                                Contact.NameTotal = Contact.NameTotal.Trim
                                Contact.NameTotal = TakeOnlyText(Contact.NameTotal)
                                II = posNextDelimiter
                            Else
                                'Extract Name total
                                CurrentDelimiter = "class=""given-name"">"
                                II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                                posNextDelimiter = strAllContacts.IndexOf("<", II + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                                II = II + CurrentDelimiter.Length
                                Contact.NameFirst = strAllContacts.Substring(II, posNextDelimiter - II)
                                II = posNextDelimiter
                                CurrentDelimiter = "class=""family-name"">"
                                II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                                posNextDelimiter = strAllContacts.IndexOf("<", II + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                                II = II + CurrentDelimiter.Length
                                Contact.NameFamily = strAllContacts.Substring(II, posNextDelimiter - II)
                                Contact.NameTotal = Contact.NameFamily + " " + Contact.NameFirst
                                II = posNextDelimiter
                            End If

                            'extract Phone
                            CurrentDelimiter = "href=""callto:"
                            ' The phone is the callto: link target up to its closing quote, i.e.
                            ' the number as written in the link.
                            II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf("""", II + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            II = II + CurrentDelimiter.Length
                            Contact.Phone = strAllContacts.Substring(II, posNextDelimiter - II)
                            II = posNextDelimiter + 1

                            'Extract Address1
                            CurrentDelimiter = "class=""street-address"">"
                            ' Street, postal code and city follow the phone, each read up to the
                            ' next <; the next entry search starts after the city.
                            II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf("<", II + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            II = II + CurrentDelimiter.Length
                            Contact.AddressStreet = strAllContacts.Substring(II, posNextDelimiter - II)

                            'Extract PostalCode
                            CurrentDelimiter = "class=""postal-code"">"
                            II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf("<", II + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            II = II + CurrentDelimiter.Length
                            Contact.AddressPostalCode = strAllContacts.Substring(II, posNextDelimiter - II)

                            'Extract City
                            CurrentDelimiter = "class=""locality"">"
                            II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf("<", II + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            II = II + CurrentDelimiter.Length
                            Contact.AddressCity = strAllContacts.Substring(II, posNextDelimiter - II)

                            II = posNextDelimiter + 1

                            Contact.AddressTotal = Contact.AddressStreet + " " + Contact.AddressPostalCode + " " + Contact.AddressCity

                            arrListContact.Add(Contact)
                        Catch
                        End Try
                        If intCurrentPage > intSingleCountPerPageMax Then Exit While
                    End While


                ElseIf TelProvider_Current = SolvoLioLocatorService.enumTelProvider.SE_GULASIDORNA Then
                    'extract text from body
                    CurrentDelimiter = "<body"
                    I = strAllContacts.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                    posNextDelimiter = strAllContacts.IndexOf("</body", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                    strAllContacts = strAllContacts.Substring(I, posNextDelimiter - I)
                    II = I + CurrentDelimiter.Length

                    CurrentDelimiter = "class=""company-result"">"
                    ' Parsing starts after the first company-result marker in the body, searched
                    ' from the start of the string.
                    II = strAllContacts.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                    II = II + CurrentDelimiter.Length

                    I = -1
                    While (True)
                        Try
                            intCurrentPage = intCurrentPage + 1
                            Contact = New clsContact

                            'extract current phone number
                            CurrentDelimiter = "class=""row header"">"
                            ' Each entry starts at a row header element; the name is the first h2
                            ' after it with tags removed.
                            I = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            If I = -1 Then
                                Exit While
                            End If

                            'Extract Name
                            II = I + CurrentDelimiter.Length
                            CurrentDelimiter = "<h2>"
                            II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf("</h2>", II + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            II = II + CurrentDelimiter.Length
                            Contact.NameTotal = strAllContacts.Substring(II, posNextDelimiter - II)
                            Contact.NameTotal = TakeOnlyText(Contact.NameTotal)


                            'Extract Phone
                            II = posNextDelimiter + 5
                            CurrentDelimiter = "class=""value"">"
                            II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf("<", II + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            II = II + CurrentDelimiter.Length
                            Contact.Phone = strAllContacts.Substring(II, posNextDelimiter - II)

                            'Extract Address1
                            II = posNextDelimiter + 1
                            CurrentDelimiter = "class=""street-address"">"
                            II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf("<", II + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            II = II + CurrentDelimiter.Length
                            Contact.AddressStreet = strAllContacts.Substring(II, posNextDelimiter - II)

                            'Extract PostalCode
                            CurrentDelimiter = "class=""postal-code"">"
                            II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf("<", II + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            II = II + CurrentDelimiter.Length
                            Contact.AddressPostalCode = strAllContacts.Substring(II, posNextDelimiter - II)

                            'Extract City
                            CurrentDelimiter = "class=""locality"">"
                            II = strAllContacts.IndexOf(CurrentDelimiter, II, StringComparison.OrdinalIgnoreCase)
                            posNextDelimiter = strAllContacts.IndexOf("<", II + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                            II = II + CurrentDelimiter.Length
                            Contact.AddressCity = strAllContacts.Substring(II, posNextDelimiter - II)

                            II = posNextDelimiter + 1

                            Contact.AddressTotal = Contact.AddressStreet + " " + Contact.AddressPostalCode + " " + Contact.AddressCity

                            arrListContact.Add(Contact)
                        Catch
                        End Try
                        If intCurrentPage > intSingleCountPerPageMax Then Exit While
                    End While

                ElseIf TelProvider_Current = SolvoLioLocatorService.enumTelProvider.FN_ALAND Then
                    'extract text from body
                    CurrentDelimiter = "<body"
                    I = strAllContacts.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                    posNextDelimiter = strAllContacts.IndexOf("</body", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                    strAllContacts = strAllContacts.Substring(I, posNextDelimiter - I)
                    II = I + CurrentDelimiter.Length
                    ' The body becomes a list of tag/text pairs; each tag is tested for class
                    ' markers and the text that follows it is the field value.
                    Dim arrData As ArrayList
                    arrData = getHTMLText(strAllContacts)
                    Contact = Nothing
                    Dim contactCopy As clsContact

                    Dim posNom As Integer

                    For Each HtmlData In arrData
                        ' A phonebook block starts a new contact; the previous one goes through
                        ' ContactAdd, which skips it when its last phone snapshot was already
                        ' added.
                        If HtmlData.Control.Contains("class=""phonebook  phonebook") Then
                            ContactAdd(Contact, arrListContact)
                            Contact = New clsContact
                        End If
                        ' a01 gives the family name and a04 the street; these stay on the working
                        ' contact and are shared by every phone snapshot of the block.
                        If HtmlData.Control.Contains("class='a01'") Then Contact.NameFamily = HtmlData.Value
                        If HtmlData.Control.Contains("class='a02'") Then
                            ' a02 values are appended with a space, so several a02 parts build one
                            ' first name.
                            Contact.NameFirst = Contact.NameFirst + " " + HtmlData.Value
                            Contact.NameFirst = Contact.NameFirst.Trim()
                        End If
                        If HtmlData.Control.Contains("class='a04'") Then Contact.AddressStreet = HtmlData.Value
                        If HtmlData.Control.Contains("class='a24'") Then
                            posNom = 1
                        End If
                        ' a03 replaces the first name and clears alreadyadded, so a second person
                        ' in the same block gets its own entry at the next a11.
                        If HtmlData.Control.Contains("class='a03'") Then
                            Contact.NameFirst = HtmlData.Value
                            Contact.alreadyadded = False
                        End If
                        ' Each a11 phone adds a copy at once and marks the working contact as
                        ' added. A block with a01 Family, a03 Anna, a11 phone, a03 Ben, a11 phone
                        ' yields two contacts sharing family name and street; contacts here enter
                        ' the list only at an a11 or when the next block starts.
                        If HtmlData.Control.Contains("class='a11'") Then
                            Contact.Phone = HtmlData.Value

                            contactCopy = Contact.Clone
                            Contact.alreadyadded = True
                            ContactAdd(contactCopy, arrListContact)
                        End If
                    Next

                ElseIf TelProvider_Current = SolvoLioLocatorService.enumTelProvider.NL_DETELFOONGIDS Then
                    'extract text from body
                    CurrentDelimiter = "<body"
                    I = strAllContacts.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                    posNextDelimiter = strAllContacts.IndexOf("</body", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                    strAllContacts = strAllContacts.Substring(I, posNextDelimiter - I)
                    II = I + CurrentDelimiter.Length
                    Dim arrData As ArrayList
                    arrData = getHTMLText(strAllContacts)
                    Contact = Nothing


                    For Each HtmlData In arrData
                        ' Each id='preview tag starts a new contact and also supplies its
                        ' NameTotal; the other fields come from the text after tags with the class
                        ' markers below, which use single quotes and are matched literally.
                        If HtmlData.Control.Contains("id='preview") Then
                            ContactAdd(Contact, arrListContact)
                            Contact = New clsContact
                        End If

                        If HtmlData.Control.Contains("id='preview") Then Contact.NameTotal = HtmlData.Value
                        If HtmlData.Control.Contains("class='street-address'") Then Contact.AddressStreet = HtmlData.Value
                        If HtmlData.Control.Contains("class='postal-code'") Then Contact.AddressPostalCode = HtmlData.Value
                        If HtmlData.Control.Contains("class='locality'") Then Contact.AddressCity = HtmlData.Value
                        If HtmlData.Control.Contains("class='tel'") Then Contact.Phone = HtmlData.Value

                    Next
                    ' Adds the last contact, which no later preview marker would flush; ContactAdd
                    ' does nothing when no entry was found.
                    ContactAdd(Contact, arrListContact)


                ElseIf TelProvider_Current = SolvoLioLocatorService.enumTelProvider.NO_1881 Then
                    'extract text from body
                    CurrentDelimiter = "<body"
                    I = strAllContacts.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                    posNextDelimiter = strAllContacts.IndexOf("</body", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                    strAllContacts = strAllContacts.Substring(I, posNextDelimiter - I)
                    II = I + CurrentDelimiter.Length
                    Dim arrData As ArrayList
                    arrData = getHTMLText(strAllContacts)
                    Contact = Nothing

                    Dim intCurrentPosInsiteFound As Integer = 0
                    Dim bzPositionActive As Boolean = False
                    For Each HtmlData In arrData
                        ' A listing tag, plain or alt, starts a contact and restarts the position
                        ' counter; fields here are taken by position, not by marker.
                        If HtmlData.Control.Contains("class=""listing """) Or HtmlData.Control.Contains("class=""listing alt""") Then
                            ContactAdd(Contact, arrListContact)
                            Contact = New clsContact
                            bzPositionActive = True
                            intCurrentPosInsiteFound = 0
                        End If
                        ' The listing tag itself counts as position 1, so case 3 is the second
                        ' pair after it, 8 the seventh and 10 the ninth. Before the first listing
                        ' the counter stays 0 and no case matches, so the Nothing contact is never
                        ' touched.
                        If bzPositionActive Then
                            intCurrentPosInsiteFound = intCurrentPosInsiteFound + 1
                        End If

                        Select Case intCurrentPosInsiteFound
                            Case 3
                                Contact.NameFamily = HtmlData.Value
                            Case 8
                                Contact.AddressPostalCode = HtmlData.Value
                            Case 10
                                Contact.Phone = HtmlData.Value
                        End Select
                    Next
                    ContactAdd(Contact, arrListContact)

                ElseIf TelProvider_Current = SolvoLioLocatorService.enumTelProvider.IT_PRONTOIT Then
                    'extract text from body
                    CurrentDelimiter = "<body"
                    I = strAllContacts.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                    posNextDelimiter = strAllContacts.IndexOf("</body", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                    strAllContacts = strAllContacts.Substring(I, posNextDelimiter - I)
                    II = I + CurrentDelimiter.Length
                    Dim arrData As ArrayList
                    arrData = getHTMLText(strAllContacts)
                    Contact = Nothing

                    Dim intCurrentPosInsiteFound As Integer = 0
                    Dim bzPositionActive As Boolean = False
                    For Each HtmlData In arrData
                        ' blocco_info starts a contact; name and street come from the cognome and
                        ' via markers.
                        If HtmlData.Control.Contains("class=""blocco_info""") Then
                            ContactAdd(Contact, arrListContact)
                            Contact = New clsContact
                        End If

                        If HtmlData.Control.Contains("class=""cognome") Then Contact.NameTotal = HtmlData.Value
                        If HtmlData.Control.Contains("class=""via""") Then Contact.AddressStreet = HtmlData.Value

                        ' The phone is positional: the telefono tag counts as 1, so the value read
                        ' is from the second pair after it; the counter then keeps rising, so only
                        ' that one pair is used.
                        If HtmlData.Control.Contains("class=""telefono""") Then
                            bzPositionActive = True
                            intCurrentPosInsiteFound = 0
                        End If
                        If bzPositionActive Then
                            intCurrentPosInsiteFound = intCurrentPosInsiteFound + 1
                        End If

                        Select Case intCurrentPosInsiteFound
                            Case 3
                                Contact.Phone = HtmlData.Value
                        End Select
                    Next
                    ContactAdd(Contact, arrListContact)

                ElseIf TelProvider_Current = SolvoLioLocatorService.enumTelProvider.HU_TELEFONKONYV Then

                    'extract text from body
                    CurrentDelimiter = "<body"
                    I = strAllContacts.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                    posNextDelimiter = strAllContacts.IndexOf("</body", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                    strAllContacts = strAllContacts.Substring(I, posNextDelimiter - I)
                    II = I + CurrentDelimiter.Length
                    Dim arrData As ArrayList
                    arrData = getHTMLText(strAllContacts)
                    Contact = Nothing

                    Dim intCurrentPosInsiteFound As Integer = 0
                    Dim bzPositionActive As Boolean = False

                    Dim intCurrentPosInsiteFoundAddress As Integer = 0
                    Dim bzPositionActiveAddress As Boolean = False

                    Dim intCurrentlistItemTitle As Integer = 0

                    Dim bzNewEntryFound As Boolean = False
                    For Each HtmlData In arrData
                        Try
                            ' listItemDetails starts a contact and resets every position tracker
                            ' and the name flag.
                            If HtmlData.Control.Contains("=""listItemDetails") Then
                                ContactAdd(Contact, arrListContact)
                                Contact = New clsContact
                                bzPositionActive = False
                                bzPositionActiveAddress = False
                                bzNewEntryFound = True
                                intCurrentPosInsiteFound = 0
                                intCurrentPosInsiteFoundAddress = 0
                                intCurrentlistItemTitle = 0
                            End If
                            If newtknFlag And HtmlData.Control.Contains("id=""card") Then
                                ContactAdd(Contact, arrListContact)
                                Contact = New clsContact
                                bzPositionActive = False
                                bzPositionActiveAddress = False
                                bzNewEntryFound = True
                                intCurrentPosInsiteFound = 0
                                intCurrentPosInsiteFoundAddress = 0
                                intCurrentlistItemTitle = 0
                            End If

                            intCurrentlistItemTitle = intCurrentlistItemTitle + 1
                            ' The first tag with an href after an entry start gives the name; a
                            ' later listItemTitle tag overwrites it.
                            If bzNewEntryFound Then
                                If HtmlData.Control.Contains("href") Then
                                    Contact.NameTotal = HtmlData.Value
                                    intCurrentlistItemTitle = 0
                                    bzNewEntryFound = False
                                End If
                            End If
                            If HtmlData.Control.Contains("id=""listItemTitle") Then Contact.NameTotal = HtmlData.Value
                            ' The address counter is raised before the marker check, so the marker
                            ' tag itself is not counted and the street is the value of the second
                            ' pair after the class="address tag.
                            If bzPositionActiveAddress Then
                                intCurrentPosInsiteFoundAddress = intCurrentPosInsiteFoundAddress + 1
                            End If
                            If HtmlData.Control.Contains("class=""address") Then
                                intCurrentPosInsiteFoundAddress = 0
                                bzPositionActiveAddress = True
                            End If
                            If intCurrentPosInsiteFoundAddress = 2 Then
                                bzPositionActiveAddress = False
                                intCurrentPosInsiteFoundAddress = 0
                                Contact.AddressStreet = HtmlData.Value
                            End If

                            ' The phone uses the same scheme with a count of 1, so it is the value
                            ' of the pair right after the phoneValue tag.
                            If bzPositionActive Then
                                intCurrentPosInsiteFound = intCurrentPosInsiteFound + 1
                            End If
                            If HtmlData.Control.Contains("class=""dd phoneValue") Then
                                intCurrentPosInsiteFound = 0
                                bzPositionActive = True
                            End If
                            If intCurrentPosInsiteFound = 1 Then
                                bzPositionActive = False
                                intCurrentPosInsiteFound = 0
                                Contact.Phone = HtmlData.Value
                            End If
                        Catch
                        End Try
                    Next
                    ContactAdd(Contact, arrListContact)

                ElseIf TelProvider_Current = SolvoLioLocatorService.enumTelProvider.SK_ZLATESTRANKY Then

                    'extract text from body
                    CurrentDelimiter = "<body"
                    I = strAllContacts.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                    posNextDelimiter = strAllContacts.IndexOf("</body", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                    strAllContacts = strAllContacts.Substring(I, posNextDelimiter - I)
                    II = I + CurrentDelimiter.Length
                    Dim arrData As ArrayList
                    arrData = getHTMLText(strAllContacts)
                    Contact = Nothing

                    Dim bzAddress_Active As Boolean

                    For Each HtmlData In arrData
                        Try
                            ' A preview_ tag starts a contact and gives its name.
                            If HtmlData.Control.Contains("id='preview_") Then
                                ContactAdd(Contact, arrListContact)
                                Contact = New clsContact
                            End If
                            If HtmlData.Control.Contains("id='preview_") Then Contact.NameTotal = HtmlData.Value

                            ' From the street-address tag on, each following value is appended to
                            ' AddressTotal until a tag containing </div> appears; tags are then
                            ' stripped from the collected text.
                            If bzAddress_Active Then
                                If HtmlData.Control.Contains("</div>") Then
                                    bzAddress_Active = False
                                    Contact.AddressTotal = TakeOnlyText(Contact.AddressTotal)
                                Else
                                    Contact.AddressTotal = Contact.AddressTotal + HtmlData.Value
                                End If
                            End If
                            If HtmlData.Control.Contains("class='street-address'") Then
                                Contact.AddressTotal = HtmlData.Value
                                bzAddress_Active = True
                            End If

                            ' The Tel.: label is removed from the phone text and the rest trimmed.
                            If HtmlData.Control.Contains("class=""tel""") Then
                                Contact.Phone = HtmlData.Value
                                Contact.Phone = Contact.Phone.Replace("Tel.:", "").Trim
                            End If
                        Catch
                        End Try
                    Next
                    ContactAdd(Contact, arrListContact)

                ElseIf TelProvider_Current = SolvoLioLocatorService.enumTelProvider.GR_WHITEPAGES Then
                    'extract text from body
                    CurrentDelimiter = "<body"
                    I = strAllContacts.IndexOf(CurrentDelimiter, StringComparison.OrdinalIgnoreCase)
                    posNextDelimiter = strAllContacts.IndexOf("</body", I + CurrentDelimiter.Length, StringComparison.OrdinalIgnoreCase)
                    strAllContacts = strAllContacts.Substring(I, posNextDelimiter - I)
                    II = I + CurrentDelimiter.Length
                    Dim arrData As ArrayList
                    ' This branch reads the page through clsMyHTML, whose pointer moves forward
                    ' with every getInnerText call, so the five fields are read in page order, one
                    ' entry per pass, until a search runs off the end.
                    mHTML = New clsMyHTML(strAllContacts)
                    arrData = getHTMLText(strAllContacts)
                    Contact = Nothing
                    While Not mHTML.isEOF
                        ' Flushes the contact of the previous pass; on the first pass Contact is
                        ' Nothing and nothing is added. The last one is flushed after the loop.
                        ContactAdd(Contact, arrListContact)
                        Contact = New clsContact
                        ' The name is the text inside the first td that has both the text-black
                        ' class and that height attribute.
                        Contact.NameTotal = mHTML.getInnerText("<td", "class=""text-black"" height=""46""")
                        ' The city is only the own text of the next align="left" div, because
                        ' onlyoneline ends the span at its start tag.
                        Contact.AddressCity = mHTML.getInnerText("<div", "align=""left""", False, True)
                        Contact.AddressStreet = mHTML.getInnerText("<span", "_straddr")
                        Contact.AddressPostalCode = mHTML.getInnerText("<span", "_postal")
                        Contact.Phone = mHTML.getInnerText("<span", "_telnumber")
                    End While
                    ContactAdd(Contact, arrListContact)

                ElseIf TelProvider_Current = CInt("llllllllllllllllllll") Then
                End If
            Next
        Catch
        End Try
        DataReceived = True
    End Sub

    ''' <summary>
    ''' Fetches a URL and returns its body with HTML entities decoded, or an empty string when the
    ''' request fails. Each call sets a 10-second timeout, disables caching and uses a fresh cookie
    ''' container, so no cookies carry over between calls.
    ''' </summary>
    Public Function getURLContent(ByVal URL As String) As String
        Dim Action_URL As Uri = Nothing
        Dim Prx As New System.Net.WebProxy
        Dim HTML_Data As String = ""
        Dim HTTP_MODE As String = "GET"
        Dim strParams As String = ""
        Dim splitURLParams As String()
        Try
            If URL.StartsWith("POST:", StringComparison.OrdinalIgnoreCase) Then
                HTTP_MODE = "POST"
                URL = URL.Substring("POST:".Length)
                ' Without a ? the split has one element and reading element 1 throws; the URL has
                ' already been stripped, so the POST goes out with an empty body.
                splitURLParams = Split(URL, "?")
                URL = splitURLParams(0)
                strParams = splitURLParams(1)
            Else
                HTTP_MODE = "GET"
            End If
        Catch
        End Try


        Try
            ' The result is assigned to an HttpWebRequest field, so only http and https URLs pass;
            ' other schemes fail the conversion and end in the Catch with an empty result.
            WRQ = System.Net.WebRequest.Create(URL)
            WRQ.CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)
            ' Timeout is in milliseconds and applies to GetRequestStream and GetResponse.
            WRQ.Timeout = 10000
            WRQ.UserAgent = "User-Agent: Mozilla/4.0 (compatible; MSIE 8.0; Windows NT 5.1; Trident/4.0; .NET CLR 1.1.4322; .NET CLR 2.0.50727; .NET CLR 3.0.04506.30; .NET CLR 3.0.4506.2152; .NET CLR 3.5.30729)"
            ' Only the credentials of the request's proxy are replaced; the proxy itself is left
            ' as the request created it.
            If Not CredentialsProxy Is Nothing Then WRQ.Proxy.Credentials = CredentialsProxy
            WRQ.AllowAutoRedirect = True
            WRQ.CookieContainer = New System.Net.CookieContainer
            Select Case HTTP_MODE
                Case "POST"
                    WRQ.Method = "POST"
                    ' ContentLength has to be set before GetRequestStream; here it is the
                    ' character count of the parameter string.
                    WRQ.ContentLength = strParams.Length
                    WRQ.ContentType = "application/x-www-form-urlencoded"
                    ' The form body is written and the writer closed before GetResponse, which
                    ' then sends the request and waits for the answer.
                    SW = New StreamWriter(WRQ.GetRequestStream())
                    SW.Write(strParams)
                    SW.Close()
                Case "GET"
                    WRQ.Method = "GET"
            End Select

            WRP = WRQ.GetResponse()

            ' With no encoding given, StreamReader reads the body as UTF-8 unless a byte-order
            ' mark says otherwise.
            SR = New StreamReader(WRP.GetResponseStream)
            HTML_Data = SR.ReadToEnd

            ' Entities such as &amp; and &quot; are decoded before returning, so every parser
            ' searches the decoded text.
            HTML_Data = System.Web.HttpUtility.HtmlDecode(HTML_Data)

        Catch

        End Try

        ' Reader and response are closed in separate Trys so the response is still closed when
        ' closing the reader throws.
        Try
            SR.Close()
        Catch

        End Try
        Try
            WRP.Close()
        Catch
        End Try


        Return HTML_Data

    End Function


    ''' <summary>
    ''' Converts SourceData from the system default encoding to the named charset and back to a
    ''' string, so characters the target charset cannot represent come out as its replacement
    ''' characters. An unknown charset name throws inside the Try and the source text is returned
    ''' unchanged. Neither ByRef argument is modified.
    ''' </summary>
    Public Function EncodeString(ByRef SourceData As String, ByRef CharSetTo As String) As String
        Dim str As String
        str = SourceData
        Dim byteSourceText As Byte()
        Dim byteConvertedText As Byte()

        Try

            byteSourceText = System.Text.Encoding.Default.GetBytes(SourceData)
            Dim enc As Encoding = System.Text.Encoding.GetEncoding(CharSetTo)

            byteConvertedText = Encoding.Convert(System.Text.Encoding.Default, enc, byteSourceText)

            str = enc.GetString(byteConvertedText)

        Catch
        End Try
        Return str

    End Function

    ''' <summary>
    ''' One tag/text pair from getHTMLText: Control holds a tag including its angle brackets, Value
    ''' the raw text between that tag and the next &lt;.
    ''' </summary>
    Public Class clsHTMLData
        Public Control As String
        Public Value As String
    End Class

    ''' <summary>
    ''' Splits HTML into a flat list of tag/text pairs. Worked: "&lt;b&gt;Hi&lt;/b&gt;x&lt;i&gt;"
    ''' gives ("&lt;b&gt;", "Hi") and ("&lt;/b&gt;", "x"); the final &lt;i&gt; has no later &lt;, so
    ''' Substring throws and the loop ends without it. The list therefore ends at the last tag
    ''' followed by another &lt;, and text before the first tag is not included.
    ''' </summary>
    Public Function getHTMLText(ByVal strHTML As String) As ArrayList

        Dim arrayListHTML As New ArrayList
        Dim HtmlData As clsHTMLData
        Dim I As Integer
        Dim II As Integer
        Dim III As Integer
        Dim IIII As Integer
        Dim strTotal As String

        strTotal = strHTML
        Try
            ' Removing CR and LF keeps every value on one line, so marker and value checks do not
            ' depend on where the page broke its lines.
            strTotal = strTotal.Replace(vbCr, "")
            strTotal = strTotal.Replace(vbLf, "")
        Catch
        End Try

        arrayListHTML.Clear()
        II = 0

        While (True)
            Try
                HtmlData = New clsHTMLData
                I = II
                III = strTotal.IndexOf("<", I, StringComparison.OrdinalIgnoreCase)
                I = III + 1
                IIII = strTotal.IndexOf(">", I, StringComparison.OrdinalIgnoreCase)
                HtmlData.Control = strTotal.Substring(III, (IIII + 1) - III)
                II = IIII + 1
                I = II
                II = strTotal.IndexOf("<", I, StringComparison.OrdinalIgnoreCase)
                HtmlData.Value = strTotal.Substring(IIII + 1, II - (IIII + 1))
                arrayListHTML.Add(HtmlData)
            Catch
                Exit While
            End Try
        End While

        Return arrayListHTML
    End Function

    ''' <summary>
    ''' Removes every &lt;...&gt; span and keeps the rest, e.g. "&lt;b&gt;Anna&lt;/b&gt; Muster"
    ''' becomes "Anna Muster". Each pass takes the first &lt; and the next &gt; after it and removes
    ''' every occurrence of that exact tag text through Replace, then looks for the first &lt;
    ''' again. A &lt; with no &gt; after it ends the loop and stays in the result. Nothing is
    ''' trimmed or decoded.
    ''' </summary>
    Public Function TakeOnlyText(ByVal strText As String) As String
        Dim All As String = strText
        Dim intCurr As Integer = strText.IndexOf("<")
        Dim II As Integer
        Dim Remove As String
        While intCurr >= 0
            Try
                II = All.IndexOf(">", intCurr)
                If II = -1 Then
                    Exit While
                End If
                Remove = All.Substring(intCurr, (II - intCurr) + 1)
                All = All.Replace(Remove, "")
            Catch
            End Try
            intCurr = All.IndexOf("<")
        End While
        Return All
    End Function


    ''' <summary>
    ''' Adds a finished contact once: Nothing is ignored and a contact with alreadyadded set is
    ''' skipped, so flushing the same object twice adds it once. Before adding, the name parts are
    ''' appended to NameTotal and the address parts to AddressTotal, then trimmed; e.g. NameTotal
    ''' "", NameFamily "Muster", NameFirst "Anna" gives "Muster Anna".
    ''' </summary>
    Public Sub ContactAdd(ByRef Contact As clsContact, ByRef arrContacts As ArrayList)
        Try
            If Contact Is Nothing Then Exit Sub
            If Contact.alreadyadded = True Then Exit Sub
            Contact.NameTotal = Contact.NameTotal + " " + Contact.NameFamily + " " + Contact.NameFirst
            Contact.NameTotal = Contact.NameTotal.Trim
            Contact.AddressTotal = Contact.AddressTotal + " " + Contact.AddressStreet + " " + Contact.AddressPostalCode + " " + Contact.AddressCity
            Contact.AddressTotal = Contact.AddressTotal.Trim
            Contact.alreadyadded = True
            arrContacts.Add(Contact)
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Forward-only reader over the tag/text pairs of one HTML string: getInnerText searches from
    ''' an internal pointer and leaves it where the match ended, and isEOF tells the caller when a
    ''' search ran through all pairs. It has its own private pair class and splitter, separate from
    ''' the outer ones.
    ''' </summary>
    Public Class clsMyHTML
        Public isEOF As Boolean = False
        Private arrData As New ArrayList
        ''' <summary>
        ''' Index of the pair where the next getInnerText search starts; pairs before it are passed
        ''' over.
        ''' </summary>
        Private pointer As Integer = 0

        Public Sub New(ByVal strHTML As String)
            arrData = getHTMLText(strHTML)
        End Sub

        ''' <summary>
        ''' Finds the first pair at or after the pointer whose tag contains strInstring and collects
        ''' the trimmed text of it and the following pairs, joined by single spaces, until a tag
        ''' closing the same element name. The name is the tag up to its first space, e.g. &lt;span
        ''' class="x_telnumber"&gt; gives &lt;span&gt; and end marker &lt;/span&gt;. If strSubstring
        ''' is given and no tag in the span contains it, the span is dropped and the search goes on.
        ''' startfromBegin restarts at pair 0.
        ''' </summary>
        Public Function getInnerText(ByVal strInstring As String,
                                     Optional ByRef strSubstring As String = "",
                                     Optional ByVal startfromBegin As Boolean = False,
                                     Optional ByVal onlyoneline As Boolean = False) As String

            Dim strReturn As String = ""
            Dim strBegin As String = ""
            Dim strAccu As String = ""
            Dim PosZeile As Integer = 0

            Dim bzEndeFound As Boolean
            Dim bzSubStringfound As Boolean
            Dim bzOneLine As Boolean

            Dim I As Integer


            If startfromBegin Then
                pointer = 0
            End If
            For Each HTMLdata As clsHTMLData In arrData
                ' PosZeile counts pairs from 0 as the loop runs; only pairs at or after the
                ' pointer take part.
                If pointer <= PosZeile Then
                    'Sollen wir ab diesem Text anfangen???
                    If strReturn.Length = 0 Then
                        ' This start test is case-sensitive, while the end-tag test below ignores
                        ' case.
                        If HTMLdata.Control.Contains(strInstring) Then
                            'ok hier beginnen wir.
                            For I = 0 To HTMLdata.Control.Length - 1
                                If HTMLdata.Control.Substring(I, 1) = " " Then
                                    bzOneLine = True
                                    strReturn = HTMLdata.Control.Substring(0, I).Trim + ">"
                                    Exit For
                                End If
                            Next
                            ' A tag with no space, such as <td>, is used whole, so its end marker
                            ' is </td>.
                            If Not bzOneLine Then
                                strReturn = HTMLdata.Control
                            End If
                            strBegin = strReturn.Replace("<", "</")
                        End If
                    End If
                    If strReturn.Length > 0 Then
                        If HTMLdata.Value.Trim.Length > 0 Then
                            strAccu = strAccu + HTMLdata.Value.Trim + " "
                        End If

                        ' strSubstring is checked against every tag in the span, not only the
                        ' start tag; an empty strSubstring always matches.
                        If HTMLdata.Control.Contains(strSubstring) Then
                            bzSubStringfound = True
                        End If
                        ' The end test ignores case, so </SPAN> closes a span opened by <span>.
                        If HTMLdata.Control.StartsWith(strBegin, StringComparison.OrdinalIgnoreCase) Then
                            bzEndeFound = True
                        End If
                        If onlyoneline Then bzEndeFound = True
                    End If
                    If bzEndeFound = True Then
                        ' With the required substring missing, all span state is cleared so the
                        ' next matching start tag begins a fresh span.
                        If Not bzSubStringfound And strSubstring.Length > 0 Then
                            strAccu = ""
                            strReturn = ""
                            strBegin = ""
                            bzEndeFound = False
                            bzOneLine = False
                        Else
                            Exit For
                        End If
                    End If
                End If
                PosZeile = PosZeile + 1
            Next
            ' Exit For leaves PosZeile on the pair that ended the span, so the next call starts
            ' there; only a search that runs through all pairs sets isEOF, and that call still
            ' returns whatever text it collected.
            If PosZeile = arrData.Count Then
                isEOF = True
            Else
                isEOF = False
            End If
            pointer = PosZeile


            Return strAccu.Trim
        End Function


        ''' <summary>
        ''' Private pair type with the same shape as the outer clsHTMLData, but with both fields
        ''' starting as empty strings.
        ''' </summary>
        Private Class clsHTMLData
            Public Control As String = ""
            Public Value As String = ""
        End Class
        ''' <summary>
        ''' Splits the same way as the outer getHTMLText, but clears and fills the instance list
        ''' arrData directly and returns that same list, so the constructor's assignment keeps one
        ''' list.
        ''' </summary>
        Private Function getHTMLText(ByVal strHTML As String) As ArrayList
            Dim HtmlData As clsHTMLData
            Dim I As Integer
            Dim II As Integer
            Dim III As Integer
            Dim IIII As Integer
            Dim strTotal As String

            strTotal = strHTML
            Try
                strTotal = strTotal.Replace(vbCr, "")
                strTotal = strTotal.Replace(vbLf, "")
            Catch
            End Try

            ' Clearing first keeps the list to the pairs of the string passed in.
            arrData.Clear()
            II = 0

            While (True)
                Try
                    HtmlData = New clsHTMLData
                    I = II
                    III = strTotal.IndexOf("<", I, StringComparison.OrdinalIgnoreCase)
                    I = III + 1
                    IIII = strTotal.IndexOf(">", I, StringComparison.OrdinalIgnoreCase)
                    HtmlData.Control = strTotal.Substring(III, (IIII + 1) - III)
                    II = IIII + 1
                    I = II
                    II = strTotal.IndexOf("<", I, StringComparison.OrdinalIgnoreCase)
                    HtmlData.Value = strTotal.Substring(IIII + 1, II - (IIII + 1))
                    arrData.Add(HtmlData)
                Catch
                    Exit While
                End Try
            End While

            Return arrData

        End Function

    End Class

End Class
