''' <summary>
''' Generates call-progress tones (ringback, busy and ringing) as 16-bit mono PCM at 44100 Hz and
''' plays them through a DirectSound device chosen by its description. Each tone is a clsTone with
''' up to four timed segments, and each segment is the sum of two sines at a given level. Tones are
''' stored as strings of the form "onoff||len,freq,freq2,level" four times, then "||device";
''' ToneData_VariableToString writes that form and ToneData_StringToVariable reads it back.
''' GetTonesString picks preset strings by country code, and InitiateTonesVariable saves them to
''' SettingsBS and parses them into the three public tone fields. The constructor must create DX and
''' DSEnum before the device-list methods or PlayTone can work; PlayTone fills the shared BUF1 array
''' and creates ToneBuffer, and StopPlay releases that buffer.
''' </summary>
Public Class clsTones
    ''' <summary>
    ''' Device object, created again on every PlayTone call for whichever device matched the tone's
    ''' description.
    ''' </summary>
    Public DS As DxVBLibA.DirectSound8
    ''' <summary>
    ''' Created once, in the constructor only, and used both to enumerate devices and to open the
    ''' chosen one.
    ''' </summary>
    Public DX As DxVBLibA.DirectX8
    ''' <summary>
    ''' Device list taken in the constructor; every method here skips entry 1 and reads device
    ''' entries from 2 up to GetCount inclusive.
    ''' </summary>
    Public DSEnum As DxVBLibA.DirectSoundEnum8
    ''' <summary>
    ''' Buffer currently playing; PlayTone stops and replaces it, and StopPlay stops it and sets it
    ''' to Nothing.
    ''' </summary>
    Public ToneBuffer As DxVBLibA.DirectSoundSecondaryBuffer8
    ''' <summary>
    ''' Shared descriptor; PlayTone sets all the fields it uses before each CreateSoundBuffer call,
    ''' so no values carry over between calls.
    ''' </summary>
    Public desc As DxVBLibA.DSBUFFERDESC
    Const PI = 3.14159265358979
    ''' <summary>
    ''' Samples per second; also fixes the buffer size, which is 2 bytes per sample times total
    ''' seconds times SRATE.
    ''' </summary>
    Const SRATE = 44100
    ''' <summary>
    ''' Sample array reused across calls; PlayTone resizes it so that its upper bound is the total
    ''' sample count.
    ''' </summary>
    Private BUF1 As buf
    ''' <summary>
    ''' Set True only once Play is reached without an exception; only StopPlay sets it back to
    ''' False.
    ''' </summary>
    Public isPlaying As Boolean = False
    ' ++++++++++++++++++++++++ TONE FEATURE
    Public ToneRingback As New clsTone
    Public ToneBusy As New clsTone
    Public ToneRinging As New clsTone
    Private TonesString As strucTonesString


    ' tone data structure
    Public Structure buf
        Dim sbuf() As Short
    End Structure

    ''' <summary>
    ''' Values 0 to 3 match the order of the comma-separated fields in one tone segment, and the
    ''' sSubString indices used in ToneData_StringToVariable.
    ''' </summary>
    Public Enum enumRow
        LENGTH = 0
        FREQUENCY = 1
        FREQUENCY2 = 2
        LEVEL = 3
    End Enum

    ''' <summary>
    ''' TONE1 to TONE4 match the Tones array indices 1 to 4, which are also the "||" field positions
    ''' of those segments in a tone string.
    ''' </summary>
    Public Enum enumColumn
        DESCRIPTION = 0
        TONE1 = 1
        TONE2 = 2
        TONE3 = 3
        TONE4 = 4
    End Enum

    ''' <summary>
    ''' Same numbering as GetToneByIndex: 0 returns ringback, 1 returns busy and 2 returns ringing.
    ''' </summary>
    Public Enum enumToneTyp
        RINGBACK = 0
        BUSY = 1
        RINGING = 2
    End Enum

    Public Class clsSingleTone
        ''' <summary>
        ''' Milliseconds; LengthSec divides by 1000. In PlayTone, a value of 0 or less skips the
        ''' segment and adds nothing to the buffer length.
        ''' </summary>
        Public Length As Integer = 0
        Public Frequency As Integer = 0
        ''' <summary>
        ''' Second sine added to the first; a value of 0 adds nothing, because sin(0) is 0 for every
        ''' sample.
        ''' </summary>
        Public Frequency2 As Integer = 0
        ''' <summary>
        ''' Amplitude of each sine is 10^(Level/10) × 10000. For example, -10 gives 1000 per sine,
        ''' so two summed frequencies peak near 2000.
        ''' </summary>
        Public Level As Integer = -10

        Public ReadOnly Property LengthSec() As Double
            Get
                Return Length / 1000
            End Get
        End Property
    End Class

    Public Class clsTone
        Public OnOff As Boolean = False
        ''' <summary>
        ''' Declares indices 0 to 4. The constructor fills only 1 to 4, and every method here uses
        ''' only 1 to 4, so index 0 stays Nothing.
        ''' </summary>
        Public Tones(4) As clsSingleTone
        ''' <summary>
        ''' Compared with DirectSound device descriptions, ignoring case. A value that matches no
        ''' device makes PlayTone use entry 1.
        ''' </summary>
        Public AudioDeviceDescription As String = ""

        Public Sub New()
            Try
                ' tones
                For nIndex = 1 To 4
                    Tones(nIndex) = New clsSingleTone
                Next
            Catch

            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Holds three serialized tones, each in the same "||"-separated format that
    ''' ToneData_StringToVariable reads.
    ''' </summary>
    Public Structure strucTonesString
        Public ToneRingback As String
        Public ToneBusy As String
        Public ToneRinging As String
    End Structure


    ''' <summary>
    ''' DX is created only if it is not already set. If creation fails, the error is logged and
    ''' DSEnum stays Nothing, so later device calls throw and log their own errors.
    ''' </summary>
    Public Sub New()
        Try
            If DX Is Nothing Then DX = New DxVBLibA.DirectX8Class
            DSEnum = DX.GetDSEnum
        Catch ex As Exception
            log_add("INTERN", "Cannot create DirectX for tones: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Trims and upper-cases both sides, then returns the GUID of the first device from entry 2
    ''' onward whose description matches. Returns "" when nothing matches or an error occurs.
    ''' </summary>
    Public Function GetAudioDeviceGuid(ByVal AudioDescription As String) As String
        Dim i As Integer
        Try
            AudioDescription = AudioDescription.Trim.ToUpper
            For i = 2 To DSEnum.GetCount
                If DSEnum.GetDescription(i).Trim.ToUpper = AudioDescription Then
                    Return DSEnum.GetGuid(i)
                End If
            Next
        Catch ex As Exception
            log_add("INTERN", "Cannot create DirectX audio device list: " & ex.Message)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Selects the first combo item that equals Description after trimming and ignoring case;
    ''' otherwise selects the first item.
    ''' </summary>
    Public Sub SelectAudioDeviceCombo(ByVal cbo As ComboBox, ByVal Description As String)
        Dim i As Integer
        Try
            ' search for the right entry
            For i = 0 To (cbo.Items.Count - 1)
                ' Items are typed Object, so .Trim is resolved at run time on each item.
                If cbo.Items(i).Trim.ToUpper = Description.Trim.ToUpper Then
                    cbo.SelectedIndex = i
                    Exit Sub
                End If
            Next
            ' not found, so just select the first entry
            cbo.SelectedIndex = 0
        Catch ex As Exception
            log_add("INTERN", "Cannot select audio device combo: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Combo position k holds DSEnum entry k + 2, because entry 1 is left out of the list.
    ''' </summary>
    Public Sub FillAudioDeviceCombo(ByVal cbo As ComboBox)
        Dim i As Integer
        Try
            cbo.Items.Clear()
            For i = 2 To DSEnum.GetCount
                cbo.Items.Add(DSEnum.GetDescription(i).Trim)
            Next
            cbo.SelectedIndex = 0
        Catch ex As Exception
            log_add("INTERN", "Cannot fill DirectX audio device combo: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the tone string in a fixed field order. For a new clsTone with OnOff False, the
    ''' result is "0||0,0,0,-10||0,0,0,-10||0,0,0,-10||0,0,0,-10||" followed by an empty device
    ''' field.
    ''' </summary>
    Public Function ToneData_VariableToString(ByVal ToneVariable As clsTone) As String
        ToneData_VariableToString = ""
        Dim sbToneString As New System.Text.StringBuilder
        Try
            ' fill string
            ' onoff
            If ToneVariable.OnOff Then
                sbToneString.Append("1")
            Else
                sbToneString.Append("0")
            End If
            ' "||" separates the top-level fields and "," separates the four values inside a
            ' segment; ToneData_StringToVariable splits on the same two delimiters.
            sbToneString.Append("||")

            ' tone 1
            sbToneString.Append(ToneVariable.Tones(1).Length)
            sbToneString.Append(",")
            sbToneString.Append(ToneVariable.Tones(1).Frequency)
            sbToneString.Append(",")
            sbToneString.Append(ToneVariable.Tones(1).Frequency2)
            sbToneString.Append(",")
            sbToneString.Append(ToneVariable.Tones(1).Level)
            sbToneString.Append("||")

            ' tone 2
            sbToneString.Append(ToneVariable.Tones(2).Length)
            sbToneString.Append(",")
            sbToneString.Append(ToneVariable.Tones(2).Frequency)
            sbToneString.Append(",")
            sbToneString.Append(ToneVariable.Tones(2).Frequency2)
            sbToneString.Append(",")
            sbToneString.Append(ToneVariable.Tones(2).Level)
            sbToneString.Append("||")

            ' tone 3
            sbToneString.Append(ToneVariable.Tones(3).Length)
            sbToneString.Append(",")
            sbToneString.Append(ToneVariable.Tones(3).Frequency)
            sbToneString.Append(",")
            sbToneString.Append(ToneVariable.Tones(3).Frequency2)
            sbToneString.Append(",")
            sbToneString.Append(ToneVariable.Tones(3).Level)
            sbToneString.Append("||")

            ' tone 4
            sbToneString.Append(ToneVariable.Tones(4).Length)
            sbToneString.Append(",")
            sbToneString.Append(ToneVariable.Tones(4).Frequency)
            sbToneString.Append(",")
            sbToneString.Append(ToneVariable.Tones(4).Frequency2)
            sbToneString.Append(",")
            sbToneString.Append(ToneVariable.Tones(4).Level)

            ' audio device
            sbToneString.Append("||")
            sbToneString.Append(ToneVariable.AudioDeviceDescription.Trim)
        Catch

        End Try
        Return sbToneString.ToString
    End Function

    ''' <summary>
    ''' Any index other than 0, 1 or 2 falls through the Select and returns Nothing.
    ''' </summary>
    Public Function GetToneByIndex(ByVal index As Integer) As clsTone
        Try
            ' return class variable according to index
            Select Case index
                Case 0
                    Return ToneRingback
                Case 1
                    Return ToneBusy
                Case 2
                    Return ToneRinging
            End Select
        Catch

        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Starts from a fresh clsTone with default values. Each field is parsed in its own Try, so a
    ''' missing or short field leaves only that part at its default.
    ''' </summary>
    Public Function ToneData_StringToVariable(ByVal ToneString As String) As clsTone
        Dim sString() As String
        Dim sSubString() As String
        Dim ToneVariable As New clsTone
        Try
            ' Splits on the two-character delimiter. For example, "0||500,425,0,-10||..." gives
            ' sString(0) = "0" and sString(1) = "500,425,0,-10".
            sString = Split(ToneString, "||")

            ' onoff
            Try
                ' Only the exact text "1" turns the tone on; any other value leaves it off.
                ToneVariable.OnOff = (sString(0) = "1")
            Catch

            End Try

            ' tone1
            Try
                sSubString = Split(sString(1), ",")
                ' Val reads the leading number and returns 0 for text that is not numeric; the
                ' result is converted to Integer on assignment.
                ToneVariable.Tones(1).Length = Val(sSubString(0))
                ToneVariable.Tones(1).Frequency = Val(sSubString(1))
                ToneVariable.Tones(1).Frequency2 = Val(sSubString(2))
                ToneVariable.Tones(1).Level = Val(sSubString(3))
            Catch

            End Try

            ' tone2
            Try
                sSubString = Split(sString(2), ",")
                ToneVariable.Tones(2).Length = Val(sSubString(0))
                ToneVariable.Tones(2).Frequency = Val(sSubString(1))
                ToneVariable.Tones(2).Frequency2 = Val(sSubString(2))
                ToneVariable.Tones(2).Level = Val(sSubString(3))
            Catch

            End Try

            ' tone3
            Try
                sSubString = Split(sString(3), ",")
                ToneVariable.Tones(3).Length = Val(sSubString(0))
                ToneVariable.Tones(3).Frequency = Val(sSubString(1))
                ToneVariable.Tones(3).Frequency2 = Val(sSubString(2))
                ToneVariable.Tones(3).Level = Val(sSubString(3))
            Catch

            End Try

            ' tone4
            Try
                sSubString = Split(sString(4), ",")
                ToneVariable.Tones(4).Length = Val(sSubString(0))
                ToneVariable.Tones(4).Frequency = Val(sSubString(1))
                ToneVariable.Tones(4).Frequency2 = Val(sSubString(2))
                ToneVariable.Tones(4).Level = Val(sSubString(3))
            Catch

            End Try

            ' audiodevice
            Try
                ' Preset strings end in "||", which leaves sString(5) empty here. With fewer than
                ' six fields, the index error is caught and the description stays "".
                ToneVariable.AudioDeviceDescription = sString(5).Trim
            Catch

            End Try
        Catch

        End Try

        Return ToneVariable
    End Function


    ''' <summary>
    ''' Opens the device named in oTone, sizes one buffer to the total length of all segments,
    ''' writes each segment's samples one after another into BUF1, copies them into a new
    ''' DirectSound buffer, and plays them once or in a loop. Any failure is logged and leaves
    ''' isPlaying unchanged.
    ''' </summary>
    Public Sub PlayTone(ByVal oTone As clsTone, ByVal boolLoop As Boolean)
        Dim i, iStart As Integer
        Dim ilaenge As Double = 0

        Try
            ' play the tone
            Dim nn = DSEnum.GetCount
            ' using right device; a description that names none ends at 1, the primary driver
            For i = DSEnum.GetCount To 2 Step -1
                ' Compares upper-cased descriptions without trimming either side; the first match
                ' found, counting downward from GetCount, ends the search.
                If DSEnum.GetDescription(i).ToUpper = oTone.AudioDeviceDescription.ToUpper Then
                    Exit For
                End If
            Next

            'Open device
            DS = DX.DirectSoundCreate(DSEnum.GetGuid(i))
            ' Priority level, tied to the main window handle; it is set on the new device before
            ' the buffer is created.
            DS.SetCooperativeLevel(modApplication.MainWindow.Handle.ToInt32, DxVBLibA.CONST_DSSCLFLAGS.DSSCL_PRIORITY)

            'Get total tone length (for buffer sizing)
            For i = 1 To 4
                ' Sums the positive lengths only. For example, the default ringback of 1000 ms
                ' plus 4000 ms gives ilaenge = 5.0 seconds.
                If oTone.Tones(i).LengthSec > 0 Then
                    ilaenge += oTone.Tones(i).LengthSec
                End If
            Next

            ' desc is reused from earlier calls, so every format field is set again here.
            With desc
                'Set buffer sizes in bytes
                .fxFormat.nFormatTag = 1
                .fxFormat.nSize = 0
                .fxFormat.lExtra = 0
                'Set sample format
                .fxFormat.nChannels = 1
                .fxFormat.lSamplesPerSec = SRATE
                .fxFormat.nBitsPerSample = 16
                ' Block align is channels × bits / 8, which is 1 × 16 / 8 = 2. The average byte
                ' rate is 44100 × 2 = 88200, and both must change if SRATE or the sample format
                ' changes.
                .fxFormat.nBlockAlign = 2
                .fxFormat.lAvgBytesPerSec = 88200
                'Set buffer flags
                .lFlags = DxVBLibA.CONST_DSBCAPSFLAGS.DSBCAPS_CTRLVOLUME Or DxVBLibA.CONST_DSBCAPSFLAGS.DSBCAPS_GLOBALFOCUS
                'Set sound size
                .lBufferBytes = 2 * ilaenge * SRATE
            End With

            ' The upper bound becomes ilaenge × SRATE, giving one extra element. For 5 s, the
            ' bound is 220500 and there are 220501 elements; the segment loops end no later than
            ' the sum of their Int lengths, which stays within this bound.
            ReDim Preserve BUF1.sbuf(ilaenge * SRATE)

            ' release an old buffer
            Try
                ' On the first call ToneBuffer is Nothing; the resulting exception is swallowed,
                ' so creation below still runs.
                ToneBuffer.Stop()
                ToneBuffer = Nothing
            Catch
            End Try

            ToneBuffer = DS.CreateSoundBuffer(desc)
            ' DirectSound volume is an attenuation, and 0 means none, so this plays at full buffer
            ' volume.
            ToneBuffer.SetVolume(0)

            'make tone
            iStart = 0

            ' The first segment starts at sample 0. Each later segment starts where the previous
            ' loop stopped.
            If oTone.Tones(1).LengthSec > 0 Then
                ' The bounds are inclusive, so a segment writes LengthSec*SRATE + 1 samples,
                ' rounded down so that the segments stay within sbuf. The sine uses the absolute
                ' index i, so a frequency carried into the next segment continues without a phase
                ' jump.
                For i = iStart To Int(oTone.Tones(1).LengthSec * SRATE) + iStart
                    ' Sinus-Funktion in die Buffer-Daten schreiben
                    ' make silence if frequency = 0
                    If oTone.Tones(1).Frequency = 0 Then
                        ' Zero frequency writes explicit silence for the whole segment length,
                        ' keeping the timing of the cadence.
                        BUF1.sbuf(i) = 0
                    Else
                        ' Example: Level -10, 425 Hz, Frequency2 0 gives 1000 × sin(2π × 425 × i /
                        ' 44100), which stays within ±1000. The value is rounded into a Short, so
                        ' two sines need Level of about +2 or below to stay within 32767.
                        BUF1.sbuf(i) = 10 ^ (oTone.Tones(1).Level / 10) * 10000 * (Math.Sin(2 * PI * oTone.Tones(1).Frequency * i / SRATE) + Math.Sin(2 * PI * oTone.Tones(1).Frequency2 * i / SRATE))
                    End If
                Next
            End If

            If oTone.Tones(2).LengthSec > 0 Then
                ' After a For loop ends, i is one past the last index, so i - 1 starts this
                ' segment on the last sample already written and overwrites it. For example,
                ' segment 1 covers 0 to 44100, then i = 44101 and segment 2 starts at 44100.
                iStart = i - 1
                For i = iStart To Int(oTone.Tones(2).LengthSec * SRATE) + iStart
                    ' Sinus-Funktion in die Buffer-Daten schreiben
                    ' make silence if frequency = 0
                    If oTone.Tones(2).Frequency = 0 Then
                        BUF1.sbuf(i) = 0
                    Else
                        BUF1.sbuf(i) = 10 ^ (oTone.Tones(2).Level / 10) * 10000 * (Math.Sin(2 * PI * oTone.Tones(2).Frequency * i / SRATE) + Math.Sin(2 * PI * oTone.Tones(2).Frequency2 * i / SRATE))
                    End If
                Next
            End If

            If oTone.Tones(3).LengthSec > 0 Then
                iStart = i - 1
                ' There is no zero-frequency branch here, but a frequency of 0 still produces 0
                ' because sin(0) is 0.
                For i = iStart To Int(oTone.Tones(3).LengthSec * SRATE) + iStart
                    ' Sinus-Funktion in die Buffer-Daten schreiben
                    BUF1.sbuf(i) = 10 ^ (oTone.Tones(3).Level / 10) * 10000 * (Math.Sin(2 * PI * oTone.Tones(3).Frequency * i / SRATE) + Math.Sin(2 * PI * oTone.Tones(3).Frequency2 * i / SRATE))
                Next
            End If

            If oTone.Tones(4).LengthSec > 0 Then
                iStart = i - 1
                ' Same sample calculation as segment 3; the absolute index i keeps the phase
                ' continuous across the segment boundary.
                For i = iStart To Int(oTone.Tones(4).LengthSec * SRATE) + iStart
                    ' Sinus-Funktion in die Buffer-Daten schreiben
                    BUF1.sbuf(i) = 10 ^ (oTone.Tones(4).Level / 10) * 10000 * (Math.Sin(2 * PI * oTone.Tones(4).Frequency * i / SRATE) + Math.Sin(2 * PI * oTone.Tones(4).Frequency2 * i / SRATE))
                Next
            End If


            ' Daten spielen Schreiben
            Dim Data_Pointer As System.Runtime.InteropServices.GCHandle
            ' Pinning stops the garbage collector from moving the array while WriteBuffer copies
            ' from its address; the handle is freed right after the copy.
            Data_Pointer = System.Runtime.InteropServices.GCHandle.Alloc(BUF1.sbuf, System.Runtime.InteropServices.GCHandleType.Pinned)
            ' Writes 2 × seconds × SRATE bytes from the start of the array, which is 441000 bytes
            ' for 5 s. This fits within the 220501 Shorts in sbuf.
            ToneBuffer.WriteBuffer(0, 2 * ilaenge * SRATE, Data_Pointer.AddrOfPinnedObject, 0)
            Data_Pointer.Free()

            'Start playing
            If boolLoop Then
                ' Looping repeats the whole buffer, so the cadence continues until StopPlay stops
                ' it.
                ToneBuffer.Play(DxVBLibA.CONST_DSBPLAYFLAGS.DSBPLAY_LOOPING)
            Else
                ' Plays the buffer once and stops at its end; isPlaying is still set True below.
                ToneBuffer.Play(DxVBLibA.CONST_DSBPLAYFLAGS.DSBPLAY_DEFAULT)
            End If
            isPlaying = True
        Catch ex As Exception
            ' Any exception, including a sample value that overflows a Short, skips playback and
            ' leaves isPlaying unchanged.
            log_add("INTERN", "Cannot generate the tone: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Stops and releases only the buffer; DS and BUF1 are kept. isPlaying becomes False even when
    ''' no buffer existed.
    ''' </summary>
    Public Sub StopPlay()
        Try
            ToneBuffer.Stop()
            ToneBuffer = Nothing
        Catch
        End Try
        isPlaying = False
    End Sub


    ''' <summary>
    ''' Gets the strings for the configured country code, writes them to SettingsBS, and then parses
    ''' them, so the settings and the tone objects hold the same values.
    ''' </summary>
    Public Sub InitiateTonesVariable()
        Dim strucTones As strucTonesString

        ' get strings
        strucTones = GetTonesString(SettingsBS.strCountryCode)

        ' set XML
        SettingsBS.ToneRingback = strucTones.ToneRingback
        SettingsBS.ToneBusy = strucTones.ToneBusy
        SettingsBS.ToneRinging = strucTones.ToneRinging

        ' fill variable
        ToneRingback = ToneData_StringToVariable(strucTones.ToneRingback)
        ToneBusy = ToneData_StringToVariable(strucTones.ToneBusy)
        ToneRinging = ToneData_StringToVariable(strucTones.ToneRinging)
    End Sub


    ''' <summary>
    ''' Returns the preset strings unless the country code matches a Case that overrides ringback or
    ''' busy.
    ''' </summary>
    Public Function GetTonesString(ByVal countryCode As String) As strucTonesString
        Dim strucTones As strucTonesString

        ' preset 
        strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
        strucTones.ToneBusy = "0||500,425,0,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
        strucTones.ToneRinging = "0||200,600,0,-10||200,500,0,-10||200,400,0,-10||2000,0,0,-10||"

        Try
            ' set TonesString according to country code
            Select Case SettingsBS.strCountryCode
                Case "93"
                Case "355"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "213"
                Case "684"
                Case "376"
                Case "244"
                    strucTones.ToneRingback = "0||1000,425,0,-10||5000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "809"
                Case "268"
                Case "54"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,480,620,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "374"
                Case "297"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "247"
                Case "61"
                    ' Four-segment cadence: 400 ms on, 200 ms off, 400 ms on, 2000 ms off, 3 s in
                    ' total. Summing 400 Hz and 450 Hz at -10 peaks near 2000.
                    strucTones.ToneRingback = "0||400,400,450,-10||200,0,0,-10||400,400,450,-10||2000,0,0,-10||"
                    strucTones.ToneBusy = "0||375,400,0,-10||375,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "672"
                    strucTones.ToneRingback = "0||400,400,450,-10||200,0,0,-10||400,400,450,-10||2000,0,0,-10||"
                    strucTones.ToneBusy = "0||375,400,0,-10||375,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "43"
                    strucTones.ToneRingback = "0||1000,420,0,-10||5000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,425,0,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "994"
                Case "242"
                Case "246"
                Case "973"
                Case "880"
                Case "375"
                Case "32"
                    strucTones.ToneRingback = "0||1000,425,0,-10||3000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,425,0,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "501"
                Case "229"
                Case "809"
                Case "975"
                Case "284"
                Case "591"
                Case "387"
                Case "267"
                Case "55"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||250,425,0,-10||250,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "284"
                Case "673"
                Case "359"
                    strucTones.ToneRingback = "0||1000,425,0,-10||9000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "226"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "257"
                Case "855"
                Case "237"
                Case "1"
                    ' Two frequencies for 2000 ms, then 4000 ms of silence; PlayTone sizes this
                    ' buffer at 6 s, which is 264600 samples.
                    strucTones.ToneRingback = "0||2000,440,480,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,480,620,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "238"
                Case "1"
                Case "345"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "238"
                Case "236"
                Case "235"
                Case "56"
                    strucTones.ToneRingback = "0||1000,480,620,-10||3000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,480,620,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "86"
                    strucTones.ToneRingback = "0||1000,450,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||350,440,0,-10||350,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "886"
                Case "57"
                    strucTones.ToneRingback = "0||1000,480,620,-10||3000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,480,620,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "269"
                Case "242"
                Case "682"
                Case "506"
                Case "385"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "53"
                Case "357"
                    strucTones.ToneRingback = "0||1500,425,0,-10||3000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "420"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "45"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||250,425,0,-10||250,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "246"
                Case "767"
                Case "809"
                Case "253"
                Case "593"
                    ' Lengths need not be round numbers: 1200 + 4560 ms gives 5.76 s, which is
                    ' 254016 samples.
                    strucTones.ToneRingback = "0||1200,425,0,-10||4560,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "20"
                    strucTones.ToneRingback = "0||2000,425,0,-10||1000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "503"
                    strucTones.ToneRingback = "0||1200,425,0,-10||5000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "240"
                Case "291"
                Case "372"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "251"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "500"
                Case "298"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "679"
                Case "358"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||300,425,0,-10||300,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "33"
                    strucTones.ToneRingback = "0||1500,440,0,-10||3500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,440,0,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "596"
                Case "594"
                Case "241"
                Case "220"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "995"
                Case "49"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,425,0,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "233"
                    strucTones.ToneRingback = "0||1000,400,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "350"
                Case "30"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||375,425,0,-10||375,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "299"
                    strucTones.ToneRingback = "0||1000,445,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "473"
                Case "671"
                Case "502"
                Case "224"
                Case "245"
                Case "592"
                Case "509"
                Case "504"
                Case "852"
                Case "36"
                    strucTones.ToneRingback = "0||1200,425,0,-10||3700,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,425,0,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "354"
                    strucTones.ToneRingback = "0||400,400,450,-10||200,0,0,-10||400,400,450,-10||2000,0,0,-10||"
                    strucTones.ToneBusy = "0||375,425,0,-10||375,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "91"
                    ' The same four-segment pattern with a single frequency; 400 + 200 + 400 +
                    ' 2600 ms gives 3.6 s.
                    strucTones.ToneRingback = "0||400,400,0,-10||200,0,0,-10||400,400,0,-10||2600,0,0,-10||"
                    strucTones.ToneBusy = "0||750,400,0,-10||750,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "62"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "98"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "964"
                Case "353"
                    strucTones.ToneRingback = "0||400,400,0,-10||200,0,0,-10||400,400,0,-10||2000,0,0,-10||"
                Case "972"
                    strucTones.ToneRingback = "0||1000,425,0,-10||3000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "39"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,400,0,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "225"
                Case "876"
                Case "81"
                    strucTones.ToneRingback = "0||1000,400,0,-10||2000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "962"
                Case "7"
                Case "254"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "855"
                Case "686"
                Case "82"
                Case "850"
                Case "965"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "996"
                Case "371"
                Case "856"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "961"
                    strucTones.ToneRingback = "0||1200,435,0,-10||4400,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "266"
                Case "231"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "370"
                    ' Shorter cycle: 800 ms of tone plus 3200 ms of silence gives a 4 s buffer.
                    strucTones.ToneRingback = "0||800,425,0,-10||3200,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "218"
                Case "423"
                Case "352"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "853"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "389"
                Case "261"
                Case "265"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "60"
                Case "960"
                Case "223"
                Case "356"
                    strucTones.ToneRingback = "0||400,400,0,-10||200,0,0,-10||400,400,0,-10||2000,0,0,-10||"
                Case "692"
                Case "596"
                Case "222"
                Case "230"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "269"
                Case "52"
                    strucTones.ToneRingback = "0||1000,440,480,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,480,620,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "691"
                Case "373"
                Case "33"
                Case "976"
                Case "473"
                Case "212"
                Case "258"
                    strucTones.ToneRingback = "0||1000,400,0,-10||5000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "95"
                Case "264"
                Case "674"
                    strucTones.ToneRingback = "0||1000,400,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "977"
                Case "31"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,425,0,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "599"
                Case "869"
                Case "687"
                Case "64"
                    strucTones.ToneRingback = "0||400,400,450,-10||200,0,0,-10||400,400,450,-10||2000,0,0,-10||"
                    strucTones.ToneBusy = "0||375,400,0,-10||375,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "505"
                Case "227"
                Case "234"
                Case "683"
                Case "850"
                Case "1670"
                Case "47"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,425,0,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "68"
                Case "92"
                    strucTones.ToneRingback = "0||1000,450,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "680"
                Case "507"
                Case "675"
                Case "595"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "51"
                    strucTones.ToneRingback = "0||1000,480,620,-10||3000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,480,620,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "63"
                Case "48"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,425,0,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "351"
                    strucTones.ToneRingback = "0||400,400,450,-10||200,0,0,-10||400,400,450,-10||2000,0,0,-10||"
                    strucTones.ToneBusy = "0||375,400,0,-10||375,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "1787"
                Case "974"
                Case "262"
                Case "40"
                    strucTones.ToneRingback = "0||2000,400,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "7"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||350,425,0,-10||350,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "250"
                Case "670"
                Case "378"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "239"
                    strucTones.ToneRingback = "0||1000,425,0,-10||5000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "966"
                    strucTones.ToneRingback = "0||2000,440,480,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,480,620,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "221"
                Case "381"
                Case "248"
                Case "232"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "65"
                Case "421"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "386"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "677"
                Case "252"
                Case "27"
                    strucTones.ToneRingback = "0||400,400,450,-10||200,0,0,-10||400,400,450,-10||2000,0,0,-10||"
                    strucTones.ToneBusy = "0||375,480,0,-10||375,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "34"
                    strucTones.ToneRingback = "0||1500,425,0,-10||3000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||250,425,0,-10||250,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "94"
                Case "290"
                Case "869"
                Case "508"
                Case "249"
                Case "597"
                Case "268"
                Case "46"
                    strucTones.ToneRingback = "0||1000,425,0,-10||5000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||250,425,0,-10||250,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "41"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||375,425,0,-10||375,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "963"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "689"
                Case "886"
                    strucTones.ToneRingback = "0||2000,440,480,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,480,620,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "7"
                Case "255"
                Case "66"
                    strucTones.ToneRingback = "0||1000,400,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "228"
                Case "690"
                Case "676"
                Case "1868"
                Case "216"
                Case "90"
                Case "993"
                Case "688"
                Case "256"
                Case "380"
                Case "971"
                Case "44"
                    strucTones.ToneRingback = "0||400,400,450,-10||200,0,0,-10||400,400,450,-10||2000,0,0,-10||"
                    ' Busy for this code uses two 375 ms segments, both at 400 Hz.
                    strucTones.ToneBusy = "0||375,400,0,-10||375,400,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "598"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "1"
                Case "7"
                Case "678"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "39"
                Case "58"
                    strucTones.ToneRingback = "0||1000,440,480,-10||3000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                    strucTones.ToneBusy = "0||500,480,620,-10||500,0,0,-10||0,0,0,-10||0,0,0,-10||"
                Case "84"
                Case "1340"
                Case "681"
                Case "685"
                Case "81"
                Case "967"
                Case "381"
                Case "243"
                Case "260"
                    strucTones.ToneRingback = "0||1000,425,0,-10||4000,0,0,-10||0,0,0,-10||0,0,0,-10||"
                ' Last Case; an empty match here leaves all three preset strings unchanged.
                Case "263"
            End Select
        Catch

        End Try

        ' No Case changes ToneRinging, so it is always the preset. Every string here begins with
        ' "0", so each parsed tone starts with OnOff False.
        Return strucTones
    End Function
End Class
