Option Explicit On 

Imports System.IO
Imports System.Windows.Forms
Imports System.DirectoryServices
Imports System.Collections.Generic
Imports Microsoft.Win32.RegistryKey
Imports System.Management
Imports System.Environment
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports VB = Microsoft.VisualBasic   ' meistens verwende ich in VB den Alias VB statt Microsoft.VisualBasic
Imports System.Runtime.InteropServices



Imports Google
Imports Google.Contacts
Imports Google.GData
Imports Google.GData.Client
Imports Google.GData.Contacts
Imports Google.GData.Extensions


Partial Public Class AllPhoneBooks
    ' get the phonenumber characteristics in a web HTML string
    Function HTMLgetChrType(ByVal character As String) As enumChrType
        Try
            Select Case character
                Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0", "+"
                    Return enumChrType.PHONEDIGIT
                Case " ", "-", "_", "/", "\", "(", ")"
                    Return enumChrType.PHONEDELIMITER
                Case Else
                    ' Asc on an empty string throws, and the Catch then gives OTHER.
                    If Asc(character) < 32 Then Return enumChrType.PHONEDELIMITER
            End Select
        Catch
        End Try
        Return enumChrType.OTHER
    End Function

    ' clean a phonenumber from unnecessary characters for save and easy access
    Function HTMLgetPhoneClean(ByVal phone As String) As String
        ' "+49 (89) 123-45" becomes "+498912345".
        Try
            Dim phoneChar As String
            Dim phoneReturn As String = ""
            For i = 0 To phone.Length - 1
                phoneChar = phone.Substring(i, 1)
                Select Case phoneChar
                    Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0", "+"
                        phoneReturn &= phoneChar
                End Select
            Next
            Return phoneReturn
        Catch
        End Try
        ' A Nothing argument makes phone.Length throw and comes back unchanged.
        Return phone
    End Function

    ' link a phonenumber in a web-HTML
    ' PARAM 1: HTML (sting)
    ' PARAM 2: Doc (system.windows.forms.htmlDocument) in comparison to HTML a string of the given document. 
    '          This part is very bogus because some times the html of the web-sites are messed with javascript functions
    '          quiet difficult to find a useful method to find the correct numbers
    ' PARAM 3: Param (string) a comma delimited List of two values (0,5)
    '          the first value: character sequences with this many symbols or less will not be recognised as phonenumbers
    '          (0 takes the maximum digits of an internal number from the settings)
    '          the second value: character sequences of exactly this length without delimiters (like a postzip code)
    '          will not be recognised as phonenumbers
    Function HTMLLinkPhoneNumber(ByVal HTML As String, Optional ByVal Doc As System.Windows.Forms.HtmlDocument = Nothing, Optional ByVal Param As String = "0,5") As String
        Dim lngMaxNumberLenght As Integer
        Dim lngMinNumberLenght As Integer
        Dim insideBrakets As Boolean
        Dim prefix As String
        Dim ptr As Integer
        Dim HTMLlen As Integer
        Dim strChar As String
        Dim strChars As Integer
        Dim strReturn As String
        Dim strTMP As String
        Dim takeNumberON As Boolean
        Dim takeNumberOFF As Boolean
        Dim ValueB As Integer
        Dim ValueE As Integer
        Dim value As Integer
        Dim DocTXT As String
        Dim takeNumberChrType As enumChrType
        takeNumberON = True
        ValueB = 0
        ValueE = 0
        DocTXT = ""
        strTMP = ""
        strReturn = ""
        Try
            If Doc Is Nothing Then
                strReturn = HTML
            Else
                strReturn = Doc.Body.InnerHtml
                DocTXT = Doc.Body.InnerText
            End If
            Try
                ' A parsing failure keeps the values set so far. A missing second value leaves the
                ' minimum at 0 and skips the fallback below.
                Dim ctPara() As String = Split(Param, ",", , CompareMethod.Binary)
                lngMaxNumberLenght = CInt(Val(ctPara(0)))
                lngMinNumberLenght = CInt(Val(ctPara(1)))
                If lngMaxNumberLenght = 0 Then lngMaxNumberLenght = SettingsBS.intMaxDigitInternalNumber
                If lngMaxNumberLenght <= 0 Then lngMaxNumberLenght = 4
            Catch ' necessary to avoid problems with faulty use (faulty parameter)
            End Try
            ' "&nbsp;" has to be replaced before "&nbsp". Otherwise the shorter pattern would
            ' leave a stray ";" after each space, and that ";" would cut a number run short.
            strReturn = strReturn.Replace("&nbsp;", " ")
            strReturn = strReturn.Replace("&nbsp", " ")
            HTMLlen = strReturn.Length - 1
            Dim posBody, posBodyE As Integer
            posBody = InStr(strReturn, "<body")
            posBodyE = InStr(strReturn, "</body")
            ' InStr counts from 1 but Substring counts from 0, so scanning starts at the "b" of
            ' "<body". With no body tag it starts at index 0.
            ptr = posBody
            ' As a 0-based bound this still covers the "<" of "</body", so a number running up to
            ' the closing tag is still ended.
            If posBodyE > 0 Then HTMLlen = posBodyE
            ' analyze all chars of the HTML string
            Do While ptr <= HTMLlen
                takeNumberOFF = False
                strChar = strReturn.Substring(ptr, 1)
                ' test if reached the start of a design part <....> or the end >
                If strChar = "<" Then
                    takeNumberON = False
                    ' A "<" ends a run. Inside a tag no run starts, because takeNumberON stays
                    ' false until ">".
                    If insideBrakets Then takeNumberOFF = True
                End If
                If strChar = ">" Then
                    insideBrakets = False
                    takeNumberON = True
                End If

                ' if other chars than phone-numbers are needed to be tested the next select is needed
                takeNumberChrType = HTMLgetChrType(strChar)
                If takeNumberChrType = enumChrType.OTHER Then
                    If insideBrakets Then takeNumberOFF = True
                End If

                ' test if the actual char is a digit to test if the PhoneCharacter will end too
                If takeNumberON Or takeNumberOFF Then      ' only test numbers and charakters like () / \ to expand a phonenumber out of a region
                    Select Case HTMLgetChrType(strChar)
                        Case enumChrType.PHONEDIGIT
                            If Not insideBrakets Then
                                ' ValueB and strChars are reset only on a run's first digit;
                                ' insideBrakets marks a run in progress.
                                ValueB = ptr
                                strChars = 0
                            End If
                            insideBrakets = True
                        Case enumChrType.PHONEDELIMITER
                            strChars += 1
                        Case enumChrType.OTHER
                            If insideBrakets Then takeNumberOFF = True
                    End Select
                Else
                    If insideBrakets Then takeNumberOFF = True
                End If
                If takeNumberOFF Then             ' This is the End of a phonenumber character sequence
                    ' The character at ptr ended the run, so the run spans ValueB to ptr - 1.
                    ValueE = ptr - 1
                    value = ValueE - ValueB + 1
                    strTMP = strReturn.Substring(ValueB, value)

                    ' store whitespaces of a character sequence
                    Dim whitespacecount As Integer
                    ' A run always starts on a digit, so Trim only removes trailing whitespace.
                    ' That is taken off the end position and the delimiter count so the link does
                    ' not include it.
                    whitespacecount = strTMP.Length - strTMP.Trim.Length
                    ValueE = ValueE - whitespacecount
                    strChars = strChars - whitespacecount

                    ' get every last whitespace out of charsequence
                    value = strTMP.Trim.Length


                    If Not Doc Is Nothing Then
                        ' With a document, a run is accepted only if it appears verbatim in the
                        ' body's rendered text.
                        If InStr(DocTXT, strTMP.Trim, CompareMethod.Binary) = 0 Then insideBrakets = False
                    End If

                    ' find unexpected results of numbers through a character sequence with a good phone number inside
                    If value > 30 Then insideBrakets = False
                    ' Runs this short or shorter are rejected, counting delimiters too. With "0,5"
                    ' the limit is intMaxDigitInternalNumber, or 4 if that is not positive.
                    If value <= lngMaxNumberLenght Then insideBrakets = False          'wenn weniger als X symbole gibt es a bisserl wahrscheinlich eine einfache Zahl
                    ' "0891234567" (8 or more characters, no delimiter) is rejected, while "089
                    ' 1234567" passes.
                    If value >= 8 And strChars = 0 Then insideBrakets = False      ' die Intelligenz der Aussortierung
                    ' With "0,5", a 5-character run without delimiters such as "80331" is
                    ' rejected.
                    If value = lngMinNumberLenght And strChars = 0 Then insideBrakets = False      ' die anderen 4-bis 3-stelligen zahlen interresieren mich nicht. (4075 klingt auch interresant)
                    If InStr(strTMP, ":", CompareMethod.Binary) Then insideBrakets = False
                    If InStr(strTMP, ".", CompareMethod.Binary) Then insideBrakets = False
                    If InStr(strTMP, ",", CompareMethod.Binary) Then insideBrakets = False
                    If InStr(strTMP, ";", CompareMethod.Binary) Then insideBrakets = False

                    If insideBrakets Then
                        If SettingsBS.TraceTimes Then log_add("HTML", "Web phonebook HTML phone detection:  " & strTMP & "    ----> OK")
                        Dim br As Boolean
                        ' SHORT becomes the digits-only callto target, and PHONE becomes the
                        ' visible text.
                        prefix = "<a href=""callto://SHORT"">PHONE" & "<a/>"
                        ' in prefix callto means clicked phone number will be dialed in callto()
                        strTMP = strReturn.Substring(ValueB, value)
                        strTMP = prepare_number_WebBook(strTMP, getCountryCodeFromDomain(If(Doc Is Nothing, "", Doc.Url.ToString)))
                        prefix = prefix.Replace("SHORT", HTMLgetPhoneClean(strTMP))       ' get search phr
                        prefix = prefix.Replace("PHONE", strTMP)
                        ' test if replace is wanted
                        br = False
                        ' Numbers starting with "+" that are shorter than 8 characters stay
                        ' unlinked.
                        br = (strTMP.Substring(0, 1) = "+") And (strTMP.Length < 8)
                        'end test
                        If Not br Then
                            strReturn = clsGeneral.ReplacePos(strReturn, ValueB, ValueE, prefix)
                            ' ptr and the end bound move by the length the replacement added, so
                            ' they follow the shifted text.
                            ptr = ptr + (prefix.Length - strTMP.Length)
                            HTMLlen = HTMLlen + (prefix.Length - strTMP.Length)
                        End If
                    End If
                    ' Run state is reset after every ended run, linked or not.
                    insideBrakets = False
                End If
                ptr = ptr + 1
            Loop
        Catch
            ' Any failure returns the HTML argument unchanged, even when Doc was given.
            Return HTML
        End Try
        Return strReturn
    End Function

    Function ReadBook(ByVal strGUID As String) As Boolean
        Dim book As strucPhonebook
        book = GetBookByGUID(strGUID)
        If book Is Nothing Then Return False
        Select Case book.DataSource
            Case enumDataSource.CSVFILE, enumDataSource.OUTLOOKFOLDERID, enumDataSource.OUTLOOKFOLDERNAME, enumDataSource.LDAPSERVER, enumDataSource.BBERRYENTERPRISE, enumDataSource.FRITZBOX, enumDataSource.SQLSERVER, enumDataSource.PHONEBOOKCSV, enumDataSource.DAVID, enumDataSource.LOTUSNOTES, enumDataSource.EXCEL, enumDataSource.ACCESS, enumDataSource.ODBC, enumDataSource.GOOGLECONTACTS
                Dim readData As strucPhonebookData = New strucPhonebookData
                Dim dateiName As String
                dateiName = ""
                Dim CString As String = ","
                Select Case book.DataSource
                    Case enumDataSource.CSVFILE
                        dateiName = book.FileName
                        ' A name without a backslash (or the system's path separator) is taken relative to appPathData.
                        If InStr(dateiName, "\") = 0 And InStr(dateiName, IO.Path.DirectorySeparatorChar) = 0 Then dateiName = appPathData & dateiName
                    Case enumDataSource.OUTLOOKFOLDERID
                        dateiName = appPathData & book.OutlookFolderID & ".csv"
                    Case enumDataSource.OUTLOOKFOLDERNAME
                        dateiName = appPathData & book.OutlookFolderName & ".csv"
                    Case enumDataSource.LDAPSERVER
                        dateiName = appPathData & book.LDAPServerName & "_" & book.LDAPDN & "_.csv"
                    Case enumDataSource.DAVID
                        dateiName = appPathData & book.DavidFolderName & ".csv"
                    Case enumDataSource.LOTUSNOTES
                        dateiName = appPathData & "LotusNotes_" & clsGeneral.FilenameOnly(book.LotusNotesFolderName) & ".csv"
                    Case enumDataSource.BBERRYENTERPRISE
                        dateiName = appPathData & "Central.csv"
                    Case enumDataSource.FRITZBOX
                        dateiName = appPathData & "BusinessPhone.csv"
                    Case enumDataSource.SQLSERVER
                        dateiName = appPathData & book.SQLServerName & "_" & book.SQLDatabase & "_" & book.SQLTable & ".csv"
                    Case enumDataSource.EXCEL
                        dateiName = appPathData & clsGeneral.FilenameOnly(book.ExcelFileName) & "_" & book.ExcelSheetName & "_.csv"
                    Case enumDataSource.ACCESS
                        dateiName = appPathData & clsGeneral.FilenameOnly(book.AccessFileName) & "_" & book.AccessTableName & "_.csv"

                    Case enumDataSource.ODBC
                        dateiName = appPathData & clsGeneral.FilenameOnly(book.ODBCName) & "_" & book.ODBCTableName & "_.csv"
                    Case enumDataSource.GOOGLECONTACTS
                        dateiName = appPathData & clsGeneral.FilenameOnly(clsGeneral.FilenameOnly(book.GoogleUser) & ".csv")
                End Select
                Dim reader As StreamReader

                Try
                    reader = New StreamReader(dateiName, True)
                Catch ex As Exception
                    Return False
                End Try
                Try
                    ' The data is cleared only after the file has opened, so an unreadable file
                    ' keeps the previous entries.
                    book.Data.Clear()
                    Dim strTMP As String = ""
                    ' At end of file ReadLine gives Nothing and the Trim below throws. The inner
                    ' Catch swallows that, and this loop condition then stops the loop.
                    Do While Not strTMP Is Nothing
                        Try
                            strTMP = reader.ReadLine
                            strTMP = strTMP.Trim
                            If strTMP Is Nothing Then Exit Do
                            If strTMP.Length > 0 Then
                                ' The separator starts as a comma. The first non-empty line
                                ' without a comma switches to ";" for that line and every later
                                ' one, never back.
                                If InStr(strTMP, CString) <= 0 Then CString = ";"
                                Dim csDataParam() As String
                                csDataParam = Split(strTMP, CString)
                                readData = New strucPhonebookData
                                readData.Attribute = enumAttribute.Undefined
                                readData.Name = clsGeneral.prepareFromSend(csDataParam(0))
                                ' A line with only one field throws here and is skipped. Field
                                ' order is name, number, ID, email, attribute, picture path,
                                ' server, address.
                                readData.Number = csDataParam(1)
                                readData.DataSource = book.DataSource
                                If csDataParam.Length > 2 Then readData.ID = csDataParam(2)
                                If readData.ID = "" Then
                                    ' IDs missing from the file are newly generated on every read,
                                    ' so they differ between reads.
                                    readData.ID = Guid.NewGuid.ToString
                                End If
                                If csDataParam.Length > 3 Then readData.Email = csDataParam(3)
                                ' Val gives 0 for a non-numeric attribute field.
                                If csDataParam.Length > 4 Then readData.Attribute = CInt(Val(csDataParam(4)))
                                If csDataParam.Length > 5 Then readData.PicturePathName = csDataParam(5)
                                If csDataParam.Length > 6 Then readData.Server = csDataParam(6)
                                If csDataParam.Length > 7 Then readData.Address = clsGeneral.prepareFromSend(csDataParam(7))
                                'now all data
                                Books.EvaluatePhonedata(readData)
                                readData.PhoneBookGUID = book.GUID
                                If readData.Name.Length > 0 Then
                                    ' Entries without a name are always dropped. Entries without a
                                    ' number are kept unless NoEntryIfNoNumber is set.
                                    If Not SettingsBS.NoEntryIfNoNumber Or (readData.Number.Length > 0) Then book.Data.Add(readData)
                                End If
                            End If
                        Catch
                        End Try
                    Loop
                Catch ex As Exception
                    Try
                    Catch
                    End Try
                End Try
                Try
                    reader.Close()
                Catch
                End Try
                Return True
            ' Other sources are not read, and the book data stays unchanged.
            Case Else
                'more to read other sources

        End Select
    End Function


    Private Sub CopyGridCells(ByVal sourceRow As DataGridViewRow, ByVal targetRow As DataGridViewRow)
        Try
            Dim i As Integer
            ' Cells are copied by index, so the target needs at least as many cells. An error
            ' stops the copy with the earlier cells already set.
            For i = 0 To sourceRow.Cells.Count - 1
                targetRow.Cells(i).Value = sourceRow.Cells(i).Value
                If i = 0 Then

                End If
                If i = 8 Then

                End If
            Next
        Catch
        End Try
    End Sub

    Function UniqueStringTo(ByVal PhoneData As strucPhonebookData) As String
        ' Any exception, such as a Nothing name, returns this empty string.
        UniqueStringTo = ""
        Try
            If PhoneData.Name.Length < 1 Then
                Return PhoneData.Number
            Else
                ' Name "Smith", AttributeChar "W", Number "0891234" gives "Smith (W 0891234)", the
                ' form UniqueStringFrom reads back.
                Return PhoneData.Name & " (" & PhoneData.AttributeChar & " " & PhoneData.Number & ")"
            End If
        Catch
        End Try
    End Function

    Function UniqueStringFrom(ByVal UniqueString As String) As strucPhonebookData
        Dim pbData As New strucPhonebookData
        Dim strNumber, strName, strAttributeChar As String
        Dim namePosition, numberPosition As Integer
        strNumber = ""
        strAttributeChar = ""
        strName = ""
        Try
            ' Expected form is "name (A number)". For "Smith (W 0891234)", "(" is at 1-based 7 and
            ' ")" at 17. That gives attribute "W" from index 7, number Substring(8, 8) trimmed to
            ' "0891234", and name Substring(0, 5) = "Smith".
            namePosition = InStr(UniqueString, "(", CompareMethod.Binary)
            If namePosition > 0 Then
                numberPosition = clsGeneral.InStringEnhanced(UniqueString, ")", True)
                ' ")" must be the last character of the trimmed text, otherwise number, name and
                ' attribute character stay empty.
                If numberPosition = UniqueString.Trim.Length Then
                    strNumber = UniqueString.Substring(namePosition + 1, numberPosition - namePosition - 2).Trim
                    If (clsGeneral.getAddresstype(strNumber) = clsGeneral.enumAddressType.Phonenumber) Then
                        ' Name and attribute are taken only when the bracketed text counts as a
                        ' phone number; otherwise only Number is filled.
                        strAttributeChar = UniqueString.Substring(namePosition, 1).Trim
                        ' namePosition - 2 assumes exactly one space before "(". The first "(" is
                        ' used, so a name containing "(" is split there.
                        strName = UniqueString.Substring(0, namePosition - 2).Trim
                    End If
                End If
            End If
        Catch
        End Try
        pbData.Number = strNumber
        pbData.Name = strName
        pbData.Attribute = Books.GetAttributeFromChar(strAttributeChar)
        Return pbData
    End Function
End Class
