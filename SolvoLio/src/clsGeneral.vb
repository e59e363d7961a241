Imports System.IO
Imports System.Text
Imports System.Globalization

''' <summary>
''' General helpers, all Shared: binary strings of the TSAPI private data, text escaping for the
''' server lines, file names, colours, processes and the keyed text encoding of the server
''' handshake and the ENCRYPT lines of JOURNAL.TXT and POWERDIALER.TXT. Several files call them
''' without the class name (project import SolvoLio.clsGeneral).
''' Binary strings hold one character per byte, character code = byte value (ChrW/AscW, so that
''' bytes above 127 survive on any code page, Mono's UTF-8 default included).
''' </summary>
Public Class clsGeneral

    Public Enum enumAddressType
        Undefined = 0
        Phonenumber = 1
        Number = 1
        IPAddress = 2
        URI = 3
        Name = 4
    End Enum

    ''' <summary>
    ''' Timer whose Elapsed fires every Interval ms between StartTimer and StopTimer while Enabled.
    ''' </summary>
    Public Class MyTimer
        Public Event Elapsed()
        Public Enabled As Boolean = True
        Private WithEvents BaseTimer As New System.Windows.Forms.Timer

        Public Property Interval() As Integer
            Get
                Return BaseTimer.Interval
            End Get
            Set(ByVal value As Integer)
                BaseTimer.Interval = value
            End Set
        End Property

        Public Sub StartTimer()
            BaseTimer.Start()
        End Sub

        Public Sub StopTimer()
            BaseTimer.Stop()
        End Sub

        Private Sub BaseTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles BaseTimer.Tick
            If Enabled Then RaiseEvent Elapsed()
        End Sub
    End Class

#Region "Binary strings"
    ''' <summary>"2B 0C 02" or "F023" (pairs, blanks ignored) to one character per byte.</summary>
    Public Shared Function hex2String(ByVal HexText As String) As String
        Dim sb As New StringBuilder
        HexText = HexText.Replace(" ", "")
        For i As Integer = 0 To HexText.Length - 2 Step 2
            sb.Append(ChrW(Convert.ToInt32(HexText.Substring(i, 2), 16)))
        Next
        Return sb.ToString
    End Function

    ''' <summary>Each character as two hex digits and a blank, for the trace.</summary>
    Public Shared Function string2hex(ByVal Text As String) As String
        Dim sb As New StringBuilder
        For Each c As Char In Text
            sb.Append(Hex(AscW(c) And &HFF).PadLeft(2, "0"c)).Append(" ")
        Next
        Return sb.ToString
    End Function

    Public Shared Function hex2dec(ByVal HexText As String) As Long
        Return Convert.ToInt64(HexText.Trim, 16)
    End Function

    ''' <summary>Big-endian value of the characters; string2dec(Mirror(x)) reads a little-endian field.</summary>
    Public Shared Function string2dec(ByVal Text As String) As Long
        Dim result As Long = 0
        For Each c As Char In Text
            result = result * 256 + (AscW(c) And &HFF)
        Next
        Return result
    End Function

    Public Shared Function Mirror(ByVal Text As String) As String
        Return StrReverse(Text)
    End Function

    ''' <summary>Four characters, little-endian; Left(…, 2) is a 16-bit length.</summary>
    Public Shared Function dec2longstring(ByVal Value As Long) As String
        Return Mirror(dec2longstring2(Value))
    End Function

    ''' <summary>Four characters, big-endian.</summary>
    Public Shared Function dec2longstring2(ByVal Value As Long) As String
        Dim sb As New StringBuilder
        For shift As Integer = 24 To 0 Step -8
            sb.Append(ChrW(CInt((Value >> shift) And &HFF)))
        Next
        Return sb.ToString
    End Function

    Public Shared Function String2Byte(ByVal Text As String) As Byte()
        Dim result(Text.Length - 1) As Byte
        For i As Integer = 0 To Text.Length - 1
            result(i) = CByte(AscW(Text(i)) And &HFF)
        Next
        Return result
    End Function

    Public Shared Function IPByte_to_IPString(ByVal IPBytes() As Byte) As String
        Return String.Join(".", Array.ConvertAll(IPBytes, Function(b) b.ToString))
    End Function

    Public Shared Function IPString_to_4ByteString(ByVal IPAddress As String) As String
        Dim parts() As String = IPAddress.Split("."c)
        If parts.Length <> 4 Then Throw New ArgumentException("no IPv4 address: " & IPAddress)
        Dim result As String = ""
        For Each part As String In parts
            result &= ChrW(CInt(part))
        Next
        Return result
    End Function

    ''' <summary>Fixed-width fields are padded with nulls or blanks; both ends lose them.</summary>
    Public Shared Function Mytrim(ByVal Text As String) As String
        Return Text.Trim(" "c, vbNullChar.Chars(0))
    End Function

    ''' <summary>True when Text holds any character other than Character.</summary>
    Public Shared Function StringContainsDifferent(ByVal Character As String, ByVal Text As String) As Boolean
        Return Text.Replace(Character, "").Length > 0
    End Function

    ''' <summary>
    ''' Mode 1: the PBX's 7-bit German characters ([\]{|}~) become Ä Ö Ü ä ö ü ß (guess from the
    ''' "special chars" of PBX names). Mode 0: control characters become blanks so text fits a frame.
    ''' </summary>
    Public Shared Function AdaptCharacter(ByVal Text As String, ByVal Mode As Integer) As String
        Dim sb As New StringBuilder
        For Each c As Char In Text
            If Mode = 1 Then
                Dim i As Integer = "[\]{|}~".IndexOf(c)
                sb.Append(If(i >= 0, "ÄÖÜäöüß"(i), c))
            Else
                sb.Append(If(AscW(c) < 32, " "c, c))
            End If
        Next
        Return sb.ToString
    End Function
#End Region

#Region "Text"
    ''' <summary>
    ''' The server lines are comma-separated, end with CR and carry "||" lists; prepareToSend
    ''' escapes %, comma, | and control characters as %XX, prepareFromSend undoes any %XX.
    ''' </summary>
    Public Shared Function prepareToSend(ByVal Text As String) As String
        Return EscapeChars(Text, "%,|")
    End Function

    Public Shared Function prepareFromSend(ByVal Text As String) As String
        Dim sb As New StringBuilder
        Dim i As Integer = 0
        If Text Is Nothing Then Return ""
        Do While i < Text.Length
            If Text(i) = "%"c AndAlso i + 2 < Text.Length AndAlso Uri.IsHexDigit(Text(i + 1)) AndAlso Uri.IsHexDigit(Text(i + 2)) Then
                sb.Append(ChrW(Convert.ToInt32(Text.Substring(i + 1, 2), 16)))
                i += 3
            Else
                sb.Append(Text(i))
                i += 1
            End If
        Loop
        Return sb.ToString
    End Function

    ''' <summary>Buddy names in the "||" line of the buddy file: | and control characters escaped.</summary>
    Public Shared Function prepareControlCharsToString(ByVal Text As String) As String
        Return EscapeChars(Text, "%|")
    End Function

    Public Shared Function prepareStringToControlChars(ByVal Text As String) As String
        Return prepareFromSend(Text)
    End Function

    Private Shared Function EscapeChars(ByVal Text As String, ByVal Chars As String) As String
        Dim sb As New StringBuilder
        If Text Is Nothing Then Return ""
        For Each c As Char In Text
            If AscW(c) < 32 OrElse Chars.IndexOf(c) >= 0 Then
                sb.Append("%").Append(Hex(AscW(c)).PadLeft(2, "0"c))
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString
    End Function

    ''' <summary>Letters and digits stay, anything else becomes "_" (column and file names).</summary>
    Public Shared Function StringNormalize(ByVal Text As String) As String
        Dim sb As New StringBuilder
        For Each c As Char In Text
            sb.Append(If(Char.IsLetterOrDigit(c), c, "_"c))
        Next
        Return sb.ToString
    End Function

    Public Shared Function Quote(ByVal Text As String) As String
        Return Chr(34) & Text & Chr(34)
    End Function

    Public Shared Function yesno(ByVal Value As Boolean) As String
        Return If(Value, "yes", "no")
    End Function

    Public Shared Function inv_yesno(ByVal Text As String) As Boolean
        Select Case Text.Trim.ToLower
            Case "yes", "1", "true", "-1", "ja"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>1-based position of Item in the Separator-separated List, 0 when absent.</summary>
    Public Shared Function FindInStringList(ByVal Item As String, ByVal List As String, ByVal CaseSensitive As Boolean, ByVal Separator As String) As Integer
        Dim parts() As String = Split(List, Separator)
        For i As Integer = 0 To parts.Length - 1
            If String.Compare(parts(i).Trim, Item, Not CaseSensitive) = 0 Then Return i + 1
        Next
        Return 0
    End Function

    ''' <summary>0-based list position of Item (a device index); the first entry when absent.</summary>
    Public Shared Function FindPosInArrayList(ByVal Item As String, ByVal List As ArrayList, ByVal CaseSensitive As Boolean) As Integer
        For i As Integer = 0 To List.Count - 1
            If String.Compare(CStr(List(i)), Item, Not CaseSensitive) = 0 Then Return i
        Next
        Return 0
    End Function

    Public Shared Function CountDelimiter(ByVal Text As String, ByVal Delimiter As String) As Integer
        Return Split(Text, Delimiter).Length - 1
    End Function

    Public Shared Function ContainsDigits(ByVal Text As String, ByVal MinCount As Integer) As Boolean
        Dim n As Integer = 0
        For Each c As Char In Text
            If Char.IsDigit(c) Then n += 1
        Next
        Return n >= MinCount
    End Function

    ''' <summary>0-based field Index of Text split at Separator, "" when there is none.</summary>
    Public Shared Function GetElement(ByVal Text As String, ByVal Separator As String, ByVal Index As Integer) As String
        Dim parts() As String = Split(Text, Separator)
        If Index < 0 OrElse Index >= parts.Length Then Return ""
        Return parts(Index)
    End Function

    ''' <summary>1-based position of Find, searched from the end when FromEnd; 0 when absent.</summary>
    Public Shared Function InStringEnhanced(ByVal Text As String, ByVal Find As String, ByVal FromEnd As Boolean) As Integer
        If FromEnd Then Return InStrRev(Text, Find)
        Return InStr(Text, Find)
    End Function

    ''' <summary>Characters from 0-based PosBegin to PosEnd (inclusive) replaced by NewText.</summary>
    Public Shared Function ReplacePos(ByVal Text As String, ByVal PosBegin As Integer, ByVal PosEnd As Integer, ByVal NewText As String) As String
        Return Text.Substring(0, PosBegin) & NewText & Text.Substring(PosEnd + 1)
    End Function

    ''' <summary>Digits, *, # and + only (what can be dialled or sent as DTMF).</summary>
    Public Shared Function PhoneNumberTrim(ByVal Number As String) As String
        Dim sb As New StringBuilder
        For Each c As Char In Number
            If Char.IsDigit(c) OrElse "*#+".IndexOf(c) >= 0 Then sb.Append(c)
        Next
        Return sb.ToString
    End Function

    ''' <summary>Letters become their telephone keypad digit ("0800-FLOWERS" to "0800-3569377").</summary>
    Public Shared Function VanityMake(ByVal Number As String) As String
        Const Keypad As String = "22233344455566677778889999"
        Dim sb As New StringBuilder
        For Each c As Char In Number.ToUpper
            sb.Append(If(c >= "A"c AndAlso c <= "Z"c, Keypad(AscW(c) - 65), c))
        Next
        Return sb.ToString
    End Function

    ''' <summary>"server!port" to "server".</summary>
    Public Shared Function OnlyServer(ByVal ServerFull As String) As String
        Return ServerFull.Split("!"c)(0)
    End Function

    Public Shared Function HashValueSimple(ByVal Text As String) As Integer
        Dim h As Long = 17
        For Each c As Char In Text
            h = (h * 31 + AscW(c)) And &H7FFFFFFFL
        Next
        Return CInt(h)
    End Function

    Public Shared Function getAddresstype(ByVal Address As String) As enumAddressType
        Return CType(SolvoLioLocatorService.getAddresstype(Address), enumAddressType)
    End Function

    Public Shared Function URLEncode(ByVal Text As String, ByVal SpaceAsPlus As Boolean) As String
        Dim result As String = Uri.EscapeDataString(Text)
        If SpaceAsPlus Then result = result.Replace("%20", "+")
        Return result
    End Function

    Public Shared Function URLDecode(ByVal Text As String) As String
        Return System.Web.HttpUtility.UrlDecode(Text)
    End Function

    ''' <summary>
    ''' A contact from marked text: an e-mail line gives Email, the first line that reads as a phone
    ''' number gives Number, the first other line the Name and the rest the Address.
    ''' </summary>
    Public Shared Function FindPhoneDataInText(ByVal Text As String) As AllPhoneBooks.strucPhonebookData
        Dim data As New AllPhoneBooks.strucPhonebookData
        For Each line As String In Text.Replace(vbCr, "").Split(vbLf.Chars(0))
            line = line.Trim
            If line.Length = 0 Then Continue For
            If data.Email.Length = 0 AndAlso line.Contains("@") AndAlso Not line.Contains(" ") Then
                data.Email = line
            ElseIf data.Number.Length = 0 AndAlso getAddresstype(line) = enumAddressType.Phonenumber Then
                data.Number = line
            ElseIf data.Name.Length = 0 Then
                data.Name = line
            Else
                data.Address = If(data.Address.Length = 0, line, data.Address & " " & line)
            End If
        Next
        Return data
    End Function
#End Region

#Region "Dates and versions"
    ''' <summary>Time since the journal date Begin as h:mm:ss.</summary>
    Public Shared Function journal_getdiffdate(ByVal Begin As String) As String
        Dim span As TimeSpan = Now.Subtract(CDate(Begin))
        Return Math.Floor(span.TotalHours).ToString & ":" & span.Minutes.ToString.PadLeft(2, "0"c) & ":" & span.Seconds.ToString.PadLeft(2, "0"c)
    End Function

    ''' <summary>"yyyyMMddHHmmss" (SMS time stamps) to a Date.</summary>
    Public Shared Function DateFromUnformatted(ByVal Text As String) As Date
        Return Date.ParseExact(Text.Trim.Substring(0, 14), "yyyyMMddHHmmss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>FILE_DATE of the update XML; the usual forms, else the local format.</summary>
    Public Shared Function String2Date(ByVal Text As String) As Date
        Dim result As Date
        Dim formats() As String = {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd", "dd.MM.yyyy HH:mm:ss", "dd.MM.yyyy", "yyyyMMddHHmmss", "yyyyMMdd"}
        If Date.TryParseExact(Text.Trim, formats, CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then Return result
        Return CDate(Text)
    End Function

    ''' <summary>1 when Version1 is bigger, -1 when smaller, 0 when equal; parts compared as numbers, missing parts are 0.</summary>
    Public Shared Function CompareVersion1IsBigger(ByVal Version1 As String, ByVal Version2 As String) As Integer
        Dim v1() As String = Version1.Replace(","c, "."c).Split("."c)
        Dim v2() As String = Version2.Replace(","c, "."c).Split("."c)
        For i As Integer = 0 To Math.Max(v1.Length, v2.Length) - 1
            Dim a As Double = If(i < v1.Length, Val(v1(i)), 0)
            Dim b As Double = If(i < v2.Length, Val(v2(i)), 0)
            If a > b Then Return 1
            If a < b Then Return -1
        Next
        Return 0
    End Function
#End Region

#Region "Encoding"
    ' A keyed XOR stream over the UTF-8 bytes, written as hex digits so the result fits a
    ' comma-separated line. It only has to round-trip with this same module (client and stand-in
    ' server); the seeds are this program's own.
    Private Const CodeSeed As String = "clsGeneral.encrypt"

    Private Shared Function XorStream(ByVal Data() As Byte, ByVal Seed As String) As Byte()
        Dim state As Long = 7919
        For Each c As Char In Seed
            state = (state * 31 + AscW(c)) And &H7FFFFFFFL
        Next
        Dim result(Data.Length - 1) As Byte
        For i As Integer = 0 To Data.Length - 1
            state = (state * 1103515245L + 12345L) And &H7FFFFFFFL
            result(i) = CByte(Data(i) Xor ((state >> 16) And &HFF))
        Next
        Return result
    End Function

    Private Shared Function EncodeHex(ByVal Text As String, ByVal Seed As String) As String
        Dim sb As New StringBuilder
        For Each b As Byte In XorStream(Encoding.UTF8.GetBytes(Text), Seed)
            sb.Append(b.ToString("X2"))
        Next
        Return sb.ToString
    End Function

    Private Shared Function DecodeHex(ByVal HexText As String, ByVal Seed As String) As String
        HexText = HexText.Trim
        Dim data(HexText.Length \ 2 - 1) As Byte
        For i As Integer = 0 To data.Length - 1
            data(i) = Convert.ToByte(HexText.Substring(i * 2, 2), 16)
        Next
        Return Encoding.UTF8.GetString(XorStream(data, Seed))
    End Function

    ''' <summary>Server handshake key and ENCRYPT lines; decrypt(encrypt(x)) = x.</summary>
    Public Shared Function encrypt(ByVal Text As String) As String
        Return EncodeHex(Text, CodeSeed)
    End Function

    Public Shared Function decrypt(ByVal Text As String) As String
        Return DecodeHex(Text, CodeSeed)
    End Function

    ''' <summary>Passwords with a key; ldRA3(leRA3(x, k), k) = x.</summary>
    Public Shared Function leRA3(ByVal Text As String, ByVal Key As String) As String
        Return EncodeHex(Text, CodeSeed & Key)
    End Function

    Public Shared Function ldRA3(ByVal Text As String, ByVal Key As String) As String
        Return DecodeHex(Text, CodeSeed & Key)
    End Function

    Private Shared RandomSource As New Random

    Public Shared Function RandomStringGenerator(ByVal Length As Integer, ByVal UpperCase As Boolean) As String
        Dim sb As New StringBuilder
        For i As Integer = 1 To Length
            sb.Append(ChrW(If(UpperCase, 65, 97) + RandomSource.Next(26)))
        Next
        Return sb.ToString
    End Function
#End Region

#Region "Files, shell and objects"
    ''' <summary>FileName relative to BasePath when it lies there, else unchanged.</summary>
    Public Shared Function ShortenFileName(ByVal FileName As String, ByVal BasePath As String) As String
        If BasePath.Length > 0 AndAlso FileName.StartsWith(BasePath, StringComparison.OrdinalIgnoreCase) Then
            Return FileName.Substring(BasePath.Length)
        End If
        Return FileName
    End Function

    ''' <summary>A relative FileName is put under BasePath; paths with a root, drive or URL scheme stay.</summary>
    Public Shared Function CompleteFileName(ByVal FileName As String, ByVal BasePath As String) As String
        If FileName.Length = 0 OrElse FileName.Contains(":") OrElse FileName.StartsWith("\") OrElse FileName.StartsWith("/") Then Return FileName
        Return BasePath & FileName
    End Function

    Public Shared Function IsFile(ByVal FileName As String, ByVal BasePath As String) As Boolean
        Return File.Exists(CompleteFileName(FileName, BasePath))
    End Function

    ''' <summary>The file name without its folder.</summary>
    Public Shared Function FilenameOnly(ByVal FileName As String) As String
        Return Path.GetFileName(FileName.Replace("\", "/"))
    End Function

    ''' <summary>Opens a file, URL or mailto: with its associated program; waits when Wait.</summary>
    Public Shared Sub ShellExecute(ByVal FileName As String, ByVal Wait As Boolean)
        Dim p As Process = Process.Start(New ProcessStartInfo(FileName) With {.UseShellExecute = True})
        If Wait AndAlso p IsNot Nothing Then p.WaitForExit()
    End Sub

    Public Shared Sub MailOpen(ByVal Address As String)
        ShellExecute("mailto:" & Address, False)
    End Sub

    Private Shared WavePlayer As System.Media.SoundPlayer

    ''' <summary>Plays a wave file (asynchronously when Async); "" stops the current sound.</summary>
    Public Shared Sub PlayWave(ByVal FileName As String, ByVal Async As Boolean)
        Try
            If WavePlayer IsNot Nothing Then WavePlayer.Stop()
            If FileName.Length = 0 Then Exit Sub
            WavePlayer = New System.Media.SoundPlayer(FileName)
            If Async Then WavePlayer.Play() Else WavePlayer.PlaySync()
        Catch ex As Exception
            log_add("INTERN", "PlayWave " & FileName & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>Deep copy through binary serialization (the types are Serializable).</summary>
    Public Shared Function ObjectCopy(ByVal Source As Object) As Object
        Using ms As New MemoryStream
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            bf.Serialize(ms, Source)
            ms.Position = 0
            Return bf.Deserialize(ms)
        End Using
    End Function
#End Region

#Region "Screen, keyboard, images, system"
    ''' <summary>Right and bottom edge of the working areas of all screens.</summary>
    Public Shared Function ScreenAllWorkingAreaSize() As Size
        Dim result As New Size(0, 0)
        For Each s As Screen In Screen.AllScreens
            result.Width = Math.Max(result.Width, s.WorkingArea.Right)
            result.Height = Math.Max(result.Height, s.WorkingArea.Bottom)
        Next
        Return result
    End Function

    ''' <summary>Waits Milliseconds while the message loop keeps running.</summary>
    Public Shared Sub WaitEvents(ByVal Milliseconds As Integer)
        Dim sw As Stopwatch = Stopwatch.StartNew
        Do While sw.ElapsedMilliseconds < Milliseconds
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Control, Shift or Alt held down now.</summary>
    Public Shared Function IsKeyPressed(ByVal Key As Keys) As Boolean
        Select Case Key
            Case Keys.ControlKey, Keys.LControlKey, Keys.RControlKey, Keys.Control
                Return (Control.ModifierKeys And Keys.Control) = Keys.Control
            Case Keys.ShiftKey, Keys.LShiftKey, Keys.RShiftKey, Keys.Shift
                Return (Control.ModifierKeys And Keys.Shift) = Keys.Shift
            Case Keys.Menu, Keys.LMenu, Keys.RMenu, Keys.Alt
                Return (Control.ModifierKeys And Keys.Alt) = Keys.Alt
        End Select
        Return False
    End Function

    ''' <summary>A hot key setting such as "F3" to its Keys value.</summary>
    Public Shared Function ConvertToKeyValue(ByVal KeyName As String) As Keys
        Return CType([Enum].Parse(GetType(Keys), KeyName.Trim, True), Keys)
    End Function

    ''' <summary>VB colour value &amp;HBBGGRR to Color and back.</summary>
    Public Shared Function ColorFromRGBvalue(ByVal RGBValue As Integer) As Color
        Return ColorTranslator.FromOle(RGBValue)
    End Function

    Public Shared Function ColorToRGBvalue(ByVal Value As Color) As Integer
        Return ColorTranslator.ToOle(Value)
    End Function

    Public Shared Function ImageToIcon(ByVal Source As Image) As Icon
        Return Icon.FromHandle(New Bitmap(Source).GetHicon)
    End Function

    ''' <summary>The picture at a file path or URL, read through WebRequest. The response is closed at once
    ''' and a copy is returned, so no file or connection stays open; a failure throws.</summary>
    Public Shared Function LoadImage(ByVal Address As String) As Image
        Using Response As System.Net.WebResponse = System.Net.WebRequest.Create(Address).GetResponse(), Picture As Image = Image.FromStream(Response.GetResponseStream())
            Return New Bitmap(Picture)
        End Using
    End Function

    ''' <summary>The image scaled so that its longer side is MaxSize pixels.</summary>
    Public Shared Function ImageResize(ByVal Source As Image, ByVal MaxSize As Integer) As Image
        Dim factor As Double = MaxSize / Math.Max(Source.Width, Source.Height)
        Return New Bitmap(Source, Math.Max(1, CInt(Source.Width * factor)), Math.Max(1, CInt(Source.Height * factor)))
    End Function

    ''' <summary>Puts the picture file at the caret of the message box (through the clipboard).</summary>
    Public Shared Sub InsertImageIntoRtb(ByVal Rtb As RichTextBox, ByVal FileName As String)
        If FileName.Length = 0 OrElse Not File.Exists(FileName) Then Exit Sub
        Using img As Image = Image.FromFile(FileName)
            Clipboard.SetImage(img)
        End Using
        Rtb.Paste()
    End Sub

    ''' <summary>Resource language of the user interface culture (guess: 0 English, 1 German, 2 French, 3 Italian, 4 Spanish).</summary>
    Public Shared Function LanguageDefault() As Integer
        Dim i As Integer = Array.IndexOf(New String() {"en", "de", "fr", "it", "es"}, CultureInfo.CurrentUICulture.TwoLetterISOLanguageName)
        Return Math.Max(i, 0)
    End Function

    Public Shared Sub OS_Version()
        log_add("INTERN", "Operating system: " & Environment.OSVersion.VersionString & ", CLR " & Environment.Version.ToString)
    End Sub

    ''' <summary>
    ''' The host name or address as an IPv4 address string; the name itself when it does not resolve.
    ''' </summary>
    Public Shared Function getIPAddress2(ByVal Host As String) As String
        Dim address As Net.IPAddress = Nothing
        If Net.IPAddress.TryParse(Host, address) Then Return Host
        Try
            For Each a As Net.IPAddress In Net.Dns.GetHostAddresses(Host)
                If a.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then Return a.ToString
            Next
        Catch
        End Try
        Return Host
    End Function
#End Region

#Region "Processes"
    ' Under Mono every copy of a managed program is a process of the runtime (mono-sgen; only the
    ' current process reports the program's own name), so on a system with /proc a copy is a
    ' process that runs the same file as this one (its main module, whatever name it was started
    ' under, e.g. mono or mono-sgen; this leaves out starters such as xvfb-run or timeout) whose
    ' /proc/<pid>/cmdline names the program file; its user is the Uid: line of /proc/<pid>/status.
    ' Without /proc (Windows) the process name and the session are compared.
    ' Processes are only ever ended by their id.

    ''' <summary>Other running processes of the program ExeName (e.g. "SolvoLio.exe"), optionally only those of this user.</summary>
    Public Shared Function ProcessFindOthers(ByVal ExeName As String, ByVal SameUser As Boolean) As List(Of Process)
        Dim result As New List(Of Process)
        Dim myself As Process = Process.GetCurrentProcess
        Dim useProc As Boolean = Directory.Exists("/proc/self")
        For Each p As Process In If(useProc, Process.GetProcesses, Process.GetProcessesByName(myself.ProcessName))
            Try
                If p.Id = myself.Id Then Continue For
                If useProc Then
                    Dim args() As String = File.ReadAllText("/proc/" & p.Id & "/cmdline").Split(vbNullChar.Chars(0))
                    If Not Array.Exists(args, Function(a) String.Equals(FilenameOnly(a), ExeName, StringComparison.OrdinalIgnoreCase)) Then Continue For
                    If p.MainModule.FileName <> myself.MainModule.FileName Then Continue For
                    If SameUser AndAlso ProcStatus(p.Id.ToString, "Uid:") <> ProcStatus("self", "Uid:") Then Continue For
                Else
                    If SameUser AndAlso p.SessionId <> myself.SessionId Then Continue For
                End If
                result.Add(p)
            Catch
            End Try
        Next
        Return result
    End Function

    ''' <summary>First value of a line of /proc/&lt;Pid&gt;/status, e.g. "Uid:" gives the real user id.</summary>
    Private Shared Function ProcStatus(ByVal Pid As String, ByVal Key As String) As String
        For Each line As String In File.ReadAllLines("/proc/" & Pid & "/status")
            If line.StartsWith(Key) Then Return line.Substring(Key.Length).Trim.Split(ControlChars.Tab, " "c)(0)
        Next
        Return ""
    End Function

    Private Shared Function MyExeName() As String
        Return Path.GetFileName(Reflection.Assembly.GetEntryAssembly.Location)
    End Function

    Public Shared Function ProcessIsMyProcessWithSameUserAlreadyRunning() As Boolean
        Return ProcessFindOthers(MyExeName, True).Count > 0
    End Function

    Public Shared Sub ProcessKillAllOtherWithSameName(ByVal WaitForExit As Boolean)
        ProcessKill(ProcessFindOthers(MyExeName, False), WaitForExit)
    End Sub

    Public Shared Sub ProcessKillAllOtherWithSameNameAndSameUser(ByVal WaitForExit As Boolean)
        ProcessKill(ProcessFindOthers(MyExeName, True), WaitForExit)
    End Sub

    Private Shared Sub ProcessKill(ByVal Processes As List(Of Process), ByVal WaitForExit As Boolean)
        For Each p As Process In Processes
            Try
                p.Kill()
                If WaitForExit Then p.WaitForExit(5000)
            Catch
            End Try
        Next
    End Sub
#End Region

End Class
