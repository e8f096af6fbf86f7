Imports System.Windows.Forms
Imports System
Imports System.Data
Imports System.IO
Imports System.Security.Cryptography
''' <summary>
''' Shared helpers for a Windows Forms program that runs on both desktop Windows and Windows CE;
''' isPC separates the two and many methods branch on it for folders, sounds, battery status and
''' font size. Settings live in plain text files of name:"value", pairs. SetSetting and GetSetting
''' read and write those files through string-scanning helpers (ExtractJSONfield, RemoveJSONfield
''' and related), not a real JSON parser. Folder getters chain from GetMyDaldarixFolder, which also
''' locates K-Config.txt, so every config read depends on that root. The CSV helpers split comma
''' lists such as stored window positions and screen sizes, and the file helpers wrap System.IO with
''' existence checks and Boolean results.
''' </summary>
Public Class pelritoUtils
    ''' <summary>
    ''' On a PC, a SCREENSIZE config value of "width,height" overrides the primary screen's working
    ''' area: "1024,600" gives 600 when bHeight is True and 1024 otherwise. On CE the config is not
    ''' read. A missing or non-numeric field yields 0 through getCSVFieldI.
    ''' </summary>
    Public Shared Function GetAppArea(bHeight As Boolean) As Integer
        Dim vAppSize As Integer = 0
        Dim sAppSize As String = ""
        If isPC() = True Then
            sAppSize = getConfigSetting("SCREENSIZE")
        End If
        If bHeight = True Then
            If sAppSize = "" Then
                vAppSize = Screen.PrimaryScreen.WorkingArea.Height
            Else
                vAppSize = getCSVFieldI(1, sAppSize)
            End If
        Else
            If sAppSize = "" Then
                vAppSize = Screen.PrimaryScreen.WorkingArea.Width
            Else
                vAppSize = getCSVFieldI(0, sAppSize)
            End If
        End If
        Return vAppSize
    End Function
    ''' <summary>
    ''' Makes up to five attempts. After each failure it waits about 0.1 s while pumping messages,
    ''' and it returns False only after the fifth failure; exceptions are never passed to the
    ''' caller.
    ''' </summary>
    Public Shared Function RetriedWriteCompleteFile(sFile As String, sContents As String) As Boolean
        Dim iRetry As Integer = 0
        While iRetry < 5
            Try
                File.WriteAllText(sFile, sContents)
                Return True
            Catch
                pauseForSecs(0.1)
            End Try
            iRetry += 1
        End While
        Return False
    End Function
    ''' <summary>
    ''' Writes "left,top" under the key WINDOW-&lt;form name&gt; in the given settings file, the
    ''' same key that RestoreWindowLocation reads.
    ''' </summary>
    Public Shared Sub SaveWindowLocation(f As Form, sConfig As String)
        Dim sFormName As String = f.Name
        Dim sLoc As String = f.Left.ToString() & "," + f.Top.ToString()
        SetSetting("WINDOW-" & sFormName, sLoc, sConfig)
    End Sub
    ''' <summary>
    ''' A missing file or key makes GetSetting return "", which has no comma, so the method returns
    ''' False and leaves the form where it is.
    ''' </summary>
    Public Shared Function RestoreWindowLocation(f As Form, sConfig As String) As Boolean
        Dim sFormName As String = f.Name
        Dim sLoc As String = GetSetting("WINDOW-" + sFormName, sConfig)
        If sLoc.Contains(",") = False Then
            Return False
        End If
        ' Without Manual start position the form would choose its own position when shown and
        ' override the Left and Top set here.
        f.StartPosition = FormStartPosition.Manual
        ' Non-numeric parts become 0 through getCSVFieldI, which puts the form at that screen
        ' edge.
        f.Left = getCSVFieldI(0, sLoc)
        f.Top = getCSVFieldI(1, sLoc)
        Return True
    End Function
    ''' <summary>
    ''' True when any UTF-16 code unit is above 127, meaning the text has something outside 7-bit
    ''' ASCII.
    ''' </summary>
    Public Shared Function ContainsUnicodeCharacter(s As String) As Boolean
        Return s.Any(Function(c) c > ChrW(127))
    End Function

    ''' <summary>
    ''' True only on a PC whose executable folder path contains "Release", compared
    ''' case-sensitively; on CE it is always False.
    ''' </summary>
    Public Shared Function isMETesting() As Boolean
        If isPC() = False Then
            Return False
        End If
        If pelritoUtils.getAppPath().Contains("Release") = True Then
            Return True
        End If
        Return False
    End Function
    Public Shared Function isLandscape() As Boolean
        ' The comparison is strict, so a square working area counts as portrait.
        If Screen.PrimaryScreen.WorkingArea.Width > Screen.PrimaryScreen.WorkingArea.Height Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' On a PC this always returns False; on CE a landscape screen is taken to mean a keyboard is
    ''' present.
    ''' </summary>
    Public Shared Function hasKeyboard() As Boolean
        If isPC() = True Then
            Return False
        End If
        Return isLandscape()
    End Function

    ''' <summary>
    ''' Requires a PC, a landscape working area, and a width of at least 800 pixels; failing any one
    ''' gives False.
    ''' </summary>
    Public Shared Function isSplitView() As Boolean
        If isPC() = False Then
            Return False
        End If
        If isLandscape() = False Then
            Return False
        End If
        If Screen.PrimaryScreen.WorkingArea.Width < 800 Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Field order and sizes must match the native Win32 structure, because the structure is passed
    ''' ByRef to GetSystemPowerStatus and filled in place.
    ''' </summary>
    Private Structure SYSTEM_POWER_STATUS
        Public ACLineStatus As Byte
        Public BatteryFlag As Byte
        Public BatteryLifePercent As Byte
        Public Reserved1 As Byte
        Public BatteryLifeTime As Int32
        Public BatteryFullLifeTime As Int32
    End Structure

    ''' <summary>
    ''' The desktop kernel32 entry point. GetBatteryStrength calls it only when isPC is True.
    ''' </summary>
    <Runtime.InteropServices.DllImportAttribute("kernel32.dll", EntryPoint:="GetSystemPowerStatus", ExactSpelling:=True, SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi)> _
    Private Shared Function GetSystemPowerStatus(ByRef pStatus As SYSTEM_POWER_STATUS) As Boolean
    End Function

    ''' <summary>
    ''' The CE extended status layout. It must match the native structure field for field, because
    ''' GetSystemPowerStatusEx writes into it directly.
    ''' </summary>
    Private Structure SYSTEM_POWER_STATUS_EX
        Public ACLineStatus As Byte
        Public BatteryFlag As Byte
        Public BatteryLifePercent As Byte
        Public Reserved1 As Byte
        Public BatteryLifeTime As Int32
        Public BatteryFullLifeTime As Int32
        Public Reserved2 As Byte
        Public BatteryBackupFlag As Byte
        Public BackupBatteryLifePercent As Byte
        Public Reserved3 As Byte
        Public BackupBatteryLifeTime As Int32
        Public BackupBatteryFullLifeTime As Int32
    End Structure

    ''' <summary>
    ''' The CE coredll entry point. GetBatteryStrength calls it only when isPC is False; fUpdate
    ''' True asks for fresh readings rather than cached ones.
    ''' </summary>
    <Runtime.InteropServices.DllImportAttribute("coredll.dll", EntryPoint:="GetSystemPowerStatusEx", ExactSpelling:=True, SetLastError:=True, CharSet:=Runtime.InteropServices.CharSet.Ansi)> _
    Private Shared Function GetSystemPowerStatusEx(ByRef pStatus As SYSTEM_POWER_STATUS_EX, ByVal fUpdate As Boolean) As Boolean
    End Function
    ''' <summary>
    ''' CE PlaySound from coredll, used by PlaySoundFile when isPC is False.
    ''' </summary>
    Private Declare Function WCE_PlaySound Lib "CoreDll.dll" Alias "PlaySound" (ByVal szSound As String, ByVal hMod As IntPtr, _
    ByVal flags As Integer) As Integer
    ''' <summary>
    ''' Desktop ANSI PlaySound from winmm, used by PlaySoundFile on a PC.
    ''' </summary>
    Private Declare Function W32_PlaySound Lib "winmm.dll" Alias "PlaySoundA" (ByVal lpszName As String, ByVal hModule As IntPtr, _
    ByVal iSuspend As Integer) As Integer
    ''' <summary>
    ''' Matching is exact and case-sensitive. "Fushia" is the accepted spelling for Fuchsia,
    ''' "Daldarix" gives RGB 255,80,0, and any other name, including a differently cased known name,
    ''' falls back to Yellow.
    ''' </summary>
    Public Shared Function GetColorFromName(sColor As String) As Drawing.Color
        Select Case sColor
            Case "Black"
                Return Drawing.Color.Black
            Case "White"
                Return Drawing.Color.White
            Case "Gray"
                Return Drawing.Color.Gray
            Case "Red"
                Return Drawing.Color.Red
            Case "Green"
                Return Drawing.Color.Green
            Case "Blue"
                Return Drawing.Color.Blue
            Case "Yellow"
                Return Drawing.Color.Yellow
            Case "Purple"
                Return Drawing.Color.Purple
            Case "Cyan"
                Return Drawing.Color.Cyan
            Case "Fushia"
                Return Drawing.Color.Fuchsia
            Case "Navy"
                Return Drawing.Color.Navy
            Case "Teal"
                Return Drawing.Color.Teal
            Case "Lime"
                Return Drawing.Color.Lime
            Case "Olive"
                Return Drawing.Color.Olive
            Case "Maroon"
                Return Drawing.Color.Maroon
            Case "Silver"
                Return Drawing.Color.Silver
            Case "Daldarix"
                Return Drawing.Color.FromArgb(&HFF, &H50, &H0)
            Case Else
                Return Drawing.Color.Yellow
        End Select
    End Function
    ''' <summary>
    ''' Returns Setfactor when it is positive and 1 otherwise. Nothing is stored, so passing a
    ''' factor does not affect later calls.
    ''' </summary>
    Public Shared Function PixFactor(Optional Setfactor As Integer = 0) As Integer
        Dim iRet As Integer = 1
        If Setfactor > 0 Then iRet = Setfactor
        Return iRet
    End Function

    Public Shared Sub PlaySoundFile(soundFile As String)
        ' A name with no backslash is treated as a resource name and resolved to the app's
        ' Resources or LowResResources folder; a full path is played as given.
        If soundFile.IndexOf("\") < 0 Then
            soundFile = GetMyMobileResourcesFile(soundFile)
        End If
        Try
            ' Both branches pass 0x20000 (131072 is the same value), the PlaySound flag meaning
            ' the string is a file name. The native return value is ignored, and exceptions such
            ' as a missing DLL on the other platform are swallowed.
            If isPC() Then
                W32_PlaySound(soundFile, 0, &H20000)
            Else
                WCE_PlaySound(soundFile, IntPtr.Zero, 131072)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Busy-waits while calling DoEvents, so other event handlers can run during the pause and the
    ''' CPU is kept busy. A zero or negative duration pumps messages once and returns at once.
    ''' </summary>
    Public Shared Sub pauseForSecs(dSecs As Double)
        If dSecs <= 0 Then
            Application.DoEvents()
            Return
        End If
        ' Elapsed time is measured with Date.Now, so a change to the system clock during the wait
        ' shortens or lengthens it.
        Dim dStart As Date = Date.Now
        Do
            Application.DoEvents()
            Dim dLast As Date = Date.Now
            Dim diff As TimeSpan = dLast.Subtract(dStart)
            If diff.TotalSeconds >= dSecs Then Exit Do
        Loop
    End Sub
    ' other devices (HTC tour) are WM 6.5 with 800x400 res are double size resources
    Public Shared Function pixels(iHiResPixels As Integer) As Integer
        ' Halves the value when the working area is narrower than 350 pixels. CInt rounds half to
        ' even, so 40 becomes 20 and 5 becomes 2.
        If Screen.PrimaryScreen.WorkingArea.Width < 350 Then Return CInt(iHiResPixels / 2) Else Return iHiResPixels
    End Function
    ''' <summary>
    ''' True only on CE with a working area at least 350 pixels wide. pixels(2) returns 2 only when
    ''' no halving took place.
    ''' </summary>
    Public Shared Function isHighResMobile() As Boolean
        Dim myOS As OperatingSystem = Environment.OSVersion
        If myOS.Platform <> PlatformID.WinCE Then
            Return False
        End If
        If pixels(2) <> 2 Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' On narrow screens it prefers a copy in LowResResources if that file exists. Otherwise it
    ''' returns the Resources path without checking that the file is there.
    ''' </summary>
    Public Shared Function GetMyMobileResourcesFile(sFile As String) As String
        If pixels(2) <> 2 Then
            Dim sTry As String = getAppPath() + "\LowResResources\" + sFile
            If File.Exists(sTry) Then
                Return sTry
            End If
        End If
        Return getAppPath() + "\Resources\" + sFile
    End Function
    ''' <summary>
    ''' Runs WWANRadioPower.exe from the app folder. Mode 1 passes "-a on" and mode 0 passes "-a
    ''' off", neither waiting; mode -1 switches off, waits for that run to end, pauses 2 s and
    ''' switches on again, also waiting. Any other mode does nothing, and launch results are not
    ''' returned.
    ''' </summary>
    Public Shared Sub PowerGPRS(iPowerMode As Integer)
        Dim sPowerApp As String = getAppPath() & "\WWANRadioPower.exe"
        If iPowerMode = 1 Then

            StartNewApp(sPowerApp, "-a on", True, False, True)
        ElseIf iPowerMode = 0 Then
            StartNewApp(sPowerApp, "-a off", True, False, True)
        ElseIf iPowerMode = -1 Then 'RESET
            StartNewApp(sPowerApp, "-a off", True, True, True)
            pauseForSecs(2)
            StartNewApp(sPowerApp, "-a on", True, True, True)
        End If
    End Sub
    Public Shared Function ToDate(sVal As String) As DateTime
        ' The same DateSerial(2014, 1, 1) value is returned whenever parsing fails.
        Dim dVal As DateTime = DateSerial(2014, 1, 1)
        Try
            ' Convert.ToDateTime parses with the current culture's date conventions, so the same
            ' text can give different dates on differently configured machines.
            dVal = Convert.ToDateTime(sVal)
        Catch ex As Exception
        End Try
        Return dVal
    End Function
    ''' <summary>
    ''' Reads each line until ReadLine returns Nothing and keeps none of them.
    ''' </summary>
    Private Sub FileReadEg(sFile As String)
        Dim sw As IO.StreamReader = New IO.StreamReader(sFile)
        Dim sLine As String
        ' Read to the end of the file.
        Do
            sLine = sw.ReadLine
            If sLine Is Nothing Then Exit Do
        Loop
        sw.Close()
    End Sub
    ''' <summary>
    ''' Overwrites any existing file. Unlike RetriedWriteCompleteFile, any IO exception reaches the
    ''' caller.
    ''' </summary>
    Public Shared Sub WriteCompleteFile(sFile As String, sContents As String)
        Dim sw As IO.StreamWriter = New IO.StreamWriter(sFile)
        sw.Write(sContents)
        sw.Close()
    End Sub
    ''' <summary>
    ''' A missing file gives "" rather than an exception, so callers cannot tell a missing file from
    ''' an empty one.
    ''' </summary>
    Public Shared Function ReadCompleteFile(sFile As String) As String
        Dim sContents As String = ""
        If File.Exists(sFile) = False Then
            Return sContents
        End If
        Dim objReader As New StreamReader(sFile)
        sContents = objReader.ReadToEnd()
        objReader.Close()
        Return sContents
    End Function
    ''' <summary>
    ''' Opens in append mode, which creates the file if needed, and adds the text plus a line break.
    ''' Any IO error returns False instead of throwing.
    ''' </summary>
    Public Shared Function AppendToFile(sFile As String, sLine As String) As Boolean
        Try
            Dim sw As IO.StreamWriter = New IO.StreamWriter(sFile, True)
            sw.WriteLine(sLine)
            sw.Close()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' A missing file gives an empty list. Line terminators are removed from each entry.
    ''' </summary>
    Public Shared Function ReadAllLines(sFile As String) As List(Of String)
        Dim lAllLines As List(Of String) = New List(Of String)
        If File.Exists(sFile) = False Then
            Return lAllLines
        End If
        Dim sLine As String
        Dim sw As IO.StreamReader = New IO.StreamReader(sFile)
        ' Read to the end of the file.
        Do
            sLine = sw.ReadLine
            If sLine Is Nothing Then Exit Do
            lAllLines.Add(sLine)
        Loop
        sw.Close()
        Return lAllLines
    End Function
    ''' <summary>
    ''' Any platform other than WinCE counts as a PC.
    ''' </summary>
    Public Shared Function isPC() As Boolean
        Dim myOS As OperatingSystem = Environment.OSVersion
        If myOS.Platform = PlatformID.WinCE Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Folder of the executing assembly's first module, with trailing backslashes removed so
    ''' callers can append "\name". For a root such as "C:\" this leaves "C:".
    ''' </summary>
    Public Shared Function getAppPath() As String
        Dim sPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName)
        sPath = sPath.TrimEnd("\")
        Return sPath
    End Function

    ''' <summary>
    ''' After each match the search restarts one character later, so overlapping matches count:
    ''' "aaa" searched for "aa" gives 2.
    ''' </summary>
    Public Shared Function getCharCount(sStr As String, sChar As String) As Integer
        Dim iPos As Integer = sStr.IndexOf(sChar, 0)
        Dim iCount As Integer = 0
        While iPos >= 0
            iCount += 1
            iPos = sStr.IndexOf(sChar, iPos + 1)
        End While
        Return iCount
    End Function
    ''' <summary>
    ''' Fields are zero-based. The loop moves past iField delimiters, and a line with too few
    ''' delimiters returns "". For field 1 of "10,20,30", the comma at 2 is found, intend is 5, and
    ''' Substring(3, 2) gives "20". Quotes are not treated specially.
    ''' </summary>
    Public Shared Function getCSVField(iField As Integer, strline As String, Optional delim As String = ",") As String
        Dim strret As String = ""
        Dim intloc As Integer = -1
        Dim i As Integer
        For i = 1 To iField
            intloc = strline.IndexOf(delim, intloc + 1)
            If intloc = -1 Then Return strret
        Next i
        ' For the last field no further delimiter exists, so the field runs to the end of the
        ' line.
        Dim intend As Integer = strline.IndexOf(delim, intloc + 1)
        If intend = -1 Then intend = strline.Length
        strret = strline.Substring(intloc + 1, intend - intloc - 1)
        Return strret
    End Function
    ''' <summary>
    ''' Returns everything after the iField-th delimiter, with iField converted through CInt: "1" on
    ''' "a,b,c" gives "b,c" and "0" gives the whole line. Too few delimiters gives "".
    ''' </summary>
    Public Shared Function getCSVRemainingFields(iField As String, strLine As String, Optional delim As String = ",")
        Dim strret As String = ""
        Dim intloc As Integer = -1
        Dim i As Integer
        For i = 1 To CInt(iField)
            intloc = strLine.IndexOf(delim, intloc + 1)
            If intloc = -1 Then Return ""
        Next i
        strret = strLine.Substring(intloc + 1)
        Return strret
    End Function
    Public Shared Function getCSVFieldN(iField As Integer, strline As String, Optional delim As String = ",") As Double
        Dim dRet As Double
        Try
            Dim sVal As String = getCSVField(iField, strline, delim)
            If sVal = "" Then Return 0
            dRet = Convert.ToDouble(sVal)
        Catch
            dRet = 0
        End Try
        Return dRet
    End Function
    ''' <summary>
    ''' ToInt already maps bad text to 0. A decimal such as "1.5" also gives 0, because
    ''' Convert.ToInt32 accepts only integer text.
    ''' </summary>
    Public Shared Function getCSVFieldI(iField As Integer, strline As String, Optional delim As String = ",") As Integer
        Dim iRet As Integer
        Try
            Dim sVal As String = getCSVField(iField, strline, delim)
            If sVal = "" Then Return 0
            iRet = ToInt(sVal)
        Catch
            iRet = 0
        End Try
        Return iRet
    End Function
    ' Only return TRUE If the run Is successful
    Public Shared Function StartNewApp(strEXE As String, strArg As String, Optional bCheckexists As Boolean = True, Optional bWait As Boolean = False, Optional bMinimized As Boolean = False) As Boolean
        If bCheckexists Then
            If File.Exists(strEXE) = False Then
                Return False
            End If
        End If
        Dim runProgram As New ProcessStartInfo
        runProgram.FileName = strEXE
        runProgram.Arguments = strArg
        If bMinimized Then runProgram.WindowStyle = ProcessWindowStyle.Minimized
        runProgram.WorkingDirectory = Path.GetDirectoryName(strEXE)
        Try
            ' Using disposes only the Process object, not the started program. With bWait the
            ' caller blocks until that program exits.
            Using myProcess As Process = Process.Start(runProgram)
                If bWait Then
                    myProcess.WaitForExit()
                End If
            End Using
        Catch
            Return False
        End Try
        Return True
    End Function
    Public Shared Function ToInt(sVal As String) As Integer
        Dim iVal As Integer = 0
        Try
            If sVal = "" Then Return 0
            iVal = Convert.ToInt32(sVal)
        Catch ex As Exception
        End Try
        Return iVal
    End Function
    Public Shared Function ToLong(sVal As String) As Long
        Dim lVal As Long = 0
        Try
            If sVal = "" Then Return 0
            lVal = Convert.ToInt64(sVal)
        Catch ex As Exception
        End Try
        Return lVal
    End Function
    Public Shared Function ToDouble(sVal As String) As Double
        Dim dVal As Double = 0
        Try
            If sVal = "" Then Return 0
            dVal = Convert.ToDouble(sVal)
        Catch ex As Exception
        End Try
        Return dVal
    End Function
    ''' <summary>
    ''' Works on flat name:"value" pairs with unquoted names, such as a:"1",b:"2". The old pair is
    ''' removed and the new pair is added at the end, so the field changes position: updating a to
    ''' "7" gives b:"2",a:"7". An empty field name returns "".
    ''' </summary>
    Public Shared Function UpdateJSONField(sFieldName As String, sNewValue As String, sJSON As String) As String
        Dim sRet As String = sJSON
        If sFieldName = "" Then Return ""
        Dim sFind As String = "," + sFieldName + ":"
        ' The leading comma lets the first field match the same ",name:" pattern as the others,
        ' and it stops a name from matching the tail of a longer one.
        sJSON = "," + sJSON
        Dim iFProp As Integer = sJSON.IndexOf(sFind)
        If iFProp = -1 Then iFProp = sJSON.ToLower.IndexOf(sFind.ToLower)
        If iFProp > -1 Then
            ' The cut runs from the comma before the name through the value's closing quote. For b
            ' in ",a:"1",b:"2"", the match is at 6, the quotes are at 9 and 11, and ",a:"1""
            ' remains.
            Dim iFPropOpen As Integer = sJSON.IndexOf("""", iFProp + 1)
            Dim iFPropClose As Integer = sJSON.IndexOf("""", iFPropOpen + 1)
            If iFPropClose > 0 Then
                sRet = sJSON.Substring(0, iFProp) + sJSON.Substring(iFPropClose + 1)
            End If
        End If
        Dim bEndedByComma As Boolean
        ' A record ending in "}," keeps the new pair inside the brace, and the "}," is put back
        ' after it.
        If sRet.EndsWith("},") = True Then
            sRet = sRet.Substring(0, sRet.Length - 2)
            bEndedByComma = True
        End If
        sRet += "," & sFieldName & ":" & """" & sNewValue & """"
        If bEndedByComma = True Then
            sRet += "},"
        End If
        ' Removes the helper comma, and any other leading commas, before returning.
        Return sRet.TrimStart(",")
    End Function
    ''' <summary>
    ''' Newlines are removed and "{" is trimmed from both ends, so multi-line settings files and
    ''' braced records both work. The value must start with a quote right after the colon. A missing
    ''' field gives "".
    ''' </summary>
    Public Shared Function ExtractJSONfield(sField As String, sJSON As String) As String
        If sField = "" Then Return ""
        sField = "," & sField & ":"
        sJSON = "," + sJSON.Replace(Environment.NewLine, "").Trim("{")
        Dim iField As Integer = sJSON.IndexOf(sField)
        If iField = -1 Then iField = sJSON.ToLower.IndexOf(sField.ToLower)
        If iField = -1 Then Return ""
        ' iField now points at the opening quote. For ",a:"1",b:"22"" and field b, iField is 9,
        ' the closing quote is at 12, and Substring(10, 2) gives "22".
        iField = iField + sField.Length
        Dim iValue As Integer = sJSON.IndexOf("""", iField + 1)
        If iValue = -1 Then Return ""
        Dim sRet As String = sJSON.Substring(iField + 1, iValue - iField - 1)
        Return sRet
    End Function
    ''' <summary>
    ''' A name is the text before each colon; the scan then jumps past the next quote-comma pair to
    ''' the start of the next name. For {a:"1",b:"2"} the result is a and b. The scan stops when no
    ''' further quote-comma pair is found.
    ''' </summary>
    Public Shared Function ExtractJSONFieldNames(sJSON As String) As List(Of String)
        Dim lRet As New List(Of String)
        Dim iPos As Integer = 0
        If sJSON.StartsWith("{") = True Then iPos = 1
        Do
            Dim ixPos As Integer = sJSON.IndexOf(":", iPos)
            If ixPos = -1 Then Exit Do
            Dim sField As String = sJSON.Substring(iPos, ixPos - iPos)
            lRet.Add(sField)
            iPos = sJSON.IndexOf(""",", ixPos)
            If iPos = -1 Then Exit Do
            iPos += 2
        Loop
        Return lRet
    End Function
    ''' <summary>
    ''' Returns the text after the named field's value and its following comma. For a:"1",b:"2" and
    ''' field a, the colon ends at 2, the quote found from 3 is at 4, and Substring(6) gives b:"2".
    ''' </summary>
    Public Shared Function ExtractJSONRemainingfields(sField As String, sJSON As String) As String
        Dim iPos As Integer = sJSON.IndexOf(sField & ":")
        If iPos = -1 Then iPos = sJSON.ToLower.IndexOf(sField.ToLower + ":")
        If iPos = -1 Then Return ""
        iPos = iPos + (sField.Length + 1)
        ' The search starts one past the opening quote, so the quote found is the value's closing
        ' one; adding 2 skips that quote and the comma.
        Dim iOpeningQuote As Integer = sJSON.IndexOf("""", iPos + 1)
        If iOpeningQuote = -1 Then Return ""
        Dim sRet As String = sJSON.Substring(iOpeningQuote + 2)
        Return sRet
    End Function

    ''' <summary>
    ''' Each ".JPG" match, case-sensitive, is taken as the end of a file name that starts after the
    ''' nearest earlier quote. photo:"A.JPG",x:"B.JPG" gives A.JPG and B.JPG. The list returns when
    ''' no more matches or no preceding quote is found.
    ''' </summary>
    Public Shared Function ExtractJSONListOfPhotos(sJSON As String) As List(Of String)
        Dim lRet As New List(Of String)
        Dim iPos As Integer = 0
        Dim iLast As Integer = 0
        Do
            iPos = sJSON.IndexOf(".JPG", iPos)
            If iPos = -1 Then Return lRet
            iPos += 4
            ' iLast stays 0, so this is the whole prefix up to and including ".JPG". LastIndexOf
            ' then finds the quote that opens the current name.
            Dim sJFN As String = sJSON.Substring(0, iPos - iLast)
            Dim iStartQ As Integer = sJFN.LastIndexOf("""")
            If iStartQ = -1 Then Return lRet
            sJFN = sJFN.Substring(iStartQ + 1)
            lRet.Add(sJFN)
        Loop
    End Function
    ''' <summary>
    ''' Removes the comma, name, colon and quoted value. Removing a from a:"1",b:"2" gives b:"2". A
    ''' missing field returns the input unchanged, and a value with no closing quote returns "".
    ''' </summary>
    Public Shared Function RemoveJSONfield(sField As String, sJSON As String) As String
        sJSON = "," & sJSON
        Dim sFindField As String = "," & sField & ":"
        Dim iFieldStarts As Integer = sJSON.IndexOf(sFindField)
        If iFieldStarts = -1 Then iFieldStarts = sJSON.ToLower.IndexOf(sFindField.ToLower)
        If iFieldStarts = -1 Then Return sJSON.TrimStart(",")
        Dim iFieldValueStarts As Integer = iFieldStarts + sFindField.Length
        Dim iFieldValueEnds As Integer = sJSON.IndexOf("""", iFieldValueStarts + 1)
        If iFieldValueEnds = -1 Then Return ""
        Dim sRet As String = sJSON.Substring(0, iFieldStarts) & sJSON.Substring(iFieldValueEnds + 1)
        Return sRet.TrimStart(",")
    End Function
    ''' <summary>
    ''' Unlike UpdateJSONField, this keeps the field in its original position. Replacing a with "9"
    ''' in a:"1",b:"2" gives a:"9",b:"2".
    ''' </summary>
    Public Shared Function ReplaceJSONfield(sField As String, sNewVal As String, sJSON As String) As String
        sJSON = "," & sJSON
        Dim sFindField As String = "," & sField & ":"
        Dim iFieldStarts As Integer = sJSON.IndexOf(sFindField)
        If iFieldStarts = -1 Then iFieldStarts = sJSON.ToLower.IndexOf(sFindField.ToLower)
        If iFieldStarts = -1 Then
            'uhoh
            Dim iInsert As Integer = sJSON.IndexOf("}")
            If iInsert = -1 Then Return sJSON.TrimStart(",")
            Dim sRest As String = sJSON.Substring(iInsert)
            sJSON = sJSON.Substring(0, iInsert) + "," + sField + ":" + """" + sNewVal + """" + sRest
        Else
            Dim iFieldValueStarts As Integer = iFieldStarts + sFindField.Length
            Dim iFieldValueEnds As Integer = sJSON.IndexOf("""", iFieldValueStarts + 1)
            If iFieldValueEnds = -1 Then Return "" 'big problem: mismatched quotes
            Dim sRet As String = sJSON.Substring(0, iFieldStarts) + "," + sField + ":" + """" + sNewVal + """" + sJSON.Substring(iFieldValueEnds + 1)
            sJSON = sRet
        End If

        Return sJSON.TrimStart(",")
    End Function
    ''' <summary>
    ''' The CURRENTJOB config value is the path of the job file. Only its first line is read, and
    ''' the field is taken from that line.
    ''' </summary>
    Public Shared Function GetJobHeader(sField As String) As String
        Dim sJobRowFile As String = getConfigSetting("CURRENTJOB")
        If File.Exists(sJobRowFile) = False Then
            Return ""
        End If
        Dim sFirstLine As String
        Dim sw As IO.StreamReader = New IO.StreamReader(sJobRowFile)
        sFirstLine = sw.ReadLine
        sw.Close()
        Return ExtractJSONfield(sField, sFirstLine)
    End Function
    ''' <summary>
    ''' Full path of the Personal special folder, or "" if looking it up throws.
    ''' </summary>
    Public Shared Function GetMyDocsFolder() As String
        Try
            Dim wce_folder As New DirectoryInfo( _
                Environment.GetFolderPath(Environment.SpecialFolder.Personal))
            Return wce_folder.FullName
        Catch
            Return ""
        End Try
    End Function
    Public Shared Function GetMyJobDataFolder() As String
        Dim sStorageFolder As String = getConfigSetting("STORAGE")
        ' "Internal" and an unset value both mean the app data folder. Any other value is used as
        ' a top-level folder name in a path with no drive letter.
        If sStorageFolder = "Internal" Or sStorageFolder = "" Then
            Return pelritoUtils.getMyDaldarixFolder & "\MobileData"
        Else
            ' STORAGE LOCATION ONLY SET IF AN SD
            Return "\" & sStorageFolder & "\K-Matic\MobileData"
        End If
    End Function
    ''' <summary>
    ''' The path returned when OS DATA is absent comes from ALTERNATIVEFOLDER in K-Overlay.txt
    ''' without checking that it exists, so it can be "".
    ''' </summary>
    Public Shared Function GetMyMappingMobileFolder() As String
        Dim sMapFolder As String = GetMyDocsFolder() & "\OS DATA"
        If Directory.Exists(sMapFolder) = False Then
            sMapFolder = getSetting("ALTERNATIVEFOLDER", getMyDaldarixFolder() & "\K-Overlay.txt")
        End If
        Return sMapFolder
    End Function
    ''' <summary>
    ''' Falls back to ALTERNATIVEFOLDER only when that folder exists; otherwise it returns the OS
    ''' Data path even though that folder is missing.
    ''' </summary>
    Public Shared Function GetMyMappingDeskTopFolder() As String
        Dim sMapFolder As String = getMyDaldarixFolder() & "\OS Data"
        If Directory.Exists(sMapFolder) = True Then
            Return sMapFolder
        End If
        Dim sAltFolder As String = getSetting("ALTERNATIVEFOLDER", getMyDaldarixFolder() & "\K-Overlay.txt")
        If Directory.Exists(sAltFolder) = True Then
            Return sAltFolder
        End If
        Return sMapFolder
    End Function
    ''' <summary>
    ''' Takes the file name without its extension and cuts it at the last "~": "C:\x\Site A~3.JFL"
    ''' gives "Site A". A "~" at position 0 is kept.
    ''' </summary>
    Public Shared Function FormatedJobName(sJob As String) As String
        Dim sRet As String = Path.GetFileNameWithoutExtension(sJob)
        Dim ix As Integer = sRet.LastIndexOf("~")
        If ix > 0 Then
            sRet = sRet.Substring(0, ix)
        End If
        Return sRet

    End Function
    ''' <summary>
    ''' Root for config, forms, temp and desktop data. On a PC, Redirect.txt next to the executable
    ''' can name another folder; line breaks are stripped, and the folder is used only if it exists.
    ''' Because K-Config.txt lives under this root, the redirect cannot come from the config file.
    ''' </summary>
    Public Shared Function GetMyDaldarixFolder() As String
        If isPC() Then
            Dim sRedirect As String = pelritoUtils.getAppPath() + "\Redirect.txt"
            If File.Exists(sRedirect) = True Then
                Dim sResult As String = ReadCompleteFile(sRedirect)
                sResult = sResult.Replace(Environment.NewLine, "")
                If IO.Directory.Exists(sResult) = True Then
                    Return sResult
                End If
            End If
        End If
        Return getMyDocsFolder() & "\K-matic"
    End Function
    ''' <summary>
    ''' DESKTOPDATAFOLDER replaces the default folder under the app root when it is set.
    ''' </summary>
    Public Shared Function GetMyDaldarixDesktopDataFolder() As String
        Dim sAlt As String = getConfigSetting("DESKTOPDATAFOLDER")
        If sAlt <> "" Then Return sAlt
        Return getMyDaldarixFolder() & "\DesktopData"
    End Function
    ''' <summary>
    ''' DESKTOPIMAGEFOLDER wins. Without it, the library follows the desktop data folder, including
    ''' any DESKTOPDATAFOLDER override.
    ''' </summary>
    Public Shared Function GetMyDaldarixDesktopImageLibraryFolder() As String
        Dim sAlt As String = getConfigSetting("DESKTOPIMAGEFOLDER")
        If sAlt <> "" Then Return sAlt
        Return getMyDaldarixDesktopDataFolder() & "\ImageLibrary"
    End Function
    ''' <summary>
    ''' There is no separate override; this always sits under the desktop data folder.
    ''' </summary>
    Public Shared Function GetMyDaldarixDesktopPostProFolder() As String
        Return getMyDaldarixDesktopDataFolder() & "\PostProLibrary"
    End Function
    ''' <summary>
    ''' DESKTOPFORMSFOLDER is honoured only on a PC. On CE, forms are always under the app root.
    ''' </summary>
    Public Shared Function GetMyDaldarixFormsFolder() As String
        If isPC() = True Then
            Dim sAlt As String = getConfigSetting("DESKTOPFORMSFOLDER")
            If sAlt <> "" Then
                Return sAlt
            End If
        End If
        Return getMyDaldarixFolder() & "\Forms"
    End Function
    ''' <summary>
    ''' Each job has its own folder holding a file of the same name: "Site1" gives &lt;job
    ''' data&gt;\Site1\Site1.JFL.
    ''' </summary>
    Public Shared Function GetJobPath(sJOBname As String) As String
        Return getMyJobDataFolder() & "\" & sJOBname & "\" & sJOBname & ".JFL"
    End Function
    ''' <summary>
    ''' Nothing here creates the folder, so writers such as AppendToFile return False if it is
    ''' missing.
    ''' </summary>
    Public Shared Function GetTempFolder() As String
        If isPC() Then
            Return getMyDaldarixFolder() & "\temp"
        End If
        Return "\temp"
    End Function
    ''' <summary>
    ''' Form definitions are &lt;forms folder&gt;\&lt;name&gt;.JSN, following any DESKTOPFORMSFOLDER
    ''' override.
    ''' </summary>
    Public Shared Function GetFormFilePath(sFormName As String) As String
        Return getMyDaldarixFormsFolder() & "\" & sFormName & ".JSN"
    End Function
    ''' <summary>
    ''' The file holds name:"value", pairs, one per line. The whole file is read with line breaks
    ''' stripped so the helpers see one line. If the stored value already equals the new one,
    ''' nothing is written. Because an absent key reads as "", setting an absent key to "" also
    ''' writes nothing.
    ''' </summary>
    Public Shared Sub SetSetting(strSetting As String, strSetTo As String, strSettingFile As String)
        Dim sFOut As String = ""
        Dim sNewSetting As String = strSetting & ":" & """" & strSetTo & """" & ","
        If File.Exists(strSettingFile) Then
            Dim sFIn As IO.StreamReader = New IO.StreamReader(strSettingFile)
            sFOut = sFIn.ReadToEnd.Replace(Environment.NewLine, "")
            sFIn.Close()
            Dim sRet As String = ExtractJSONfield(strSetting, sFOut)
            If sRet = strSetTo Then Exit Sub
            ' The old pair is removed before the new one is appended, so a changed setting moves
            ' to the end of the file.
            sFOut = RemoveJSONfield(strSetting, sFOut)
        End If
        sFOut += sNewSetting
        Dim sFOut2 As IO.StreamWriter = New IO.StreamWriter(strSettingFile, False)
        ' Adding a line break after every quote-comma puts each pair on its own line; readers
        ' strip these breaks again.
        sFOut2.Write(sFOut.Replace("""" + ",", """" + "," + Environment.NewLine))
        sFOut2.Close()
    End Sub
    ''' <summary>
    ''' A missing file gives "". ExtractJSONfield removes line breaks itself, so the multi-line
    ''' layout from SetSetting reads correctly.
    ''' </summary>
    Public Shared Function GetSetting(strSetting As String, strSettingFile As String, Optional ByRef ln As Integer = -1) As String
        If File.Exists(strSettingFile) = False Then Return ""
        Dim sr As StreamReader = New StreamReader(strSettingFile)
        Dim sJSON As String = sr.ReadToEnd
        sr.Close()
        Return ExtractJSONfield(strSetting, sJSON)
    End Function
    ''' <summary>
    ''' K-Config.txt sits in the app root and is reread on every call, so changes written by
    ''' SetConfigSetting are visible at once.
    ''' </summary>
    Public Shared Function GetConfigSetting(sSetting As String) As String
        Dim sConfig As String = getMyDaldarixFolder() & "\K-Config.txt"
        Return GetSetting(sSetting, sConfig)
    End Function
    Public Shared Sub SetConfigSetting(sSetting As String, sValue As String)
        Dim sConfig As String = getMyDaldarixFolder() & "\K-Config.txt"
        SetSetting(sSetting, sValue, sConfig)
    End Sub
    ''' <summary>
    ''' Counts only the top folder's matches. A missing folder or any other error gives 0.
    ''' </summary>
    Public Shared Function GetFileCount(sFolder As String, sWild As String) As Integer
        Try
            Dim filePaths As String() = Directory.GetFiles(sFolder, sWild)
            Return filePaths.Length
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Returns -1 for a missing file, which keeps it apart from an existing empty file of length 0.
    ''' </summary>
    Public Shared Function GetFileLength(sFile As String) As Long
        If File.Exists(sFile) = False Then Return -1
        Dim fi As IO.FileInfo = New IO.FileInfo(sFile)
        Return fi.Length
    End Function
    ''' <summary>
    ''' A missing source counts as success. The target folder is created, any existing target is
    ''' deleted first, and the result is checked by looking for the target. Exceptions from Delete
    ''' or Move reach the caller.
    ''' </summary>
    Public Shared Function MoveFile(sFile As String, sMoveToFolder As String) As Boolean
        If File.Exists(sFile) = False Then Return True
        Directory.CreateDirectory(sMoveToFolder)
        Dim sTarget As String = sMoveToFolder & "\" & Path.GetFileName(sFile)
        If File.Exists(sTarget) Then
            File.Delete(sTarget)
            If File.Exists(sTarget) Then Return False
        End If
        File.Move(sFile, sTarget)
        If File.Exists(sTarget) = False Then Return False
        Return True
    End Function
    ''' <summary>
    ''' The Boolean from each MoveFile call is ignored. False appears only when listing or a move
    ''' throws, which also stops the remaining moves.
    ''' </summary>
    Public Shared Function MoveFiles(sFolder As String, sWild As String, sMoveToFolder As String) As Boolean
        Try
            Dim filePaths As String() = Directory.GetFiles(sFolder, sWild)
            For Each f In filePaths
                MoveFile(f, sMoveToFolder)
            Next
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Returns -1 on success and 0 on any failure. Existing targets are overwritten, and a failure
    ''' stops the loop, leaving the earlier copies in place.
    ''' </summary>
    Public Shared Function FileCopyAll(sSourceFolder As String, sWild As String, sTargetFolder As String) As Integer
        Dim sTarget As String
        Try
            Directory.CreateDirectory(sTargetFolder)
            Dim filePaths As String() = Directory.GetFiles(sSourceFolder, sWild)
            For Each f In filePaths
                sTarget = sTargetFolder + "\" + Path.GetFileName(f)
                File.Copy(f, sTarget, True)
            Next
        Catch ex As Exception
            Return 0
        End Try
        Return -1
    End Function
    Public Shared Function isOdd(inumber As Integer) As Boolean
        ' The division is floating point, so negative values work too: -3 / 2 = -1.5, Floor gives
        ' -2, times 2 gives -4, which differs from -3, so the result is True.
        If (Math.Floor(inumber / 2) * 2 <> inumber) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' In .NET custom formats "/" and ":" are replaced by the current culture's date and time
    ''' separators, so the output can differ between machines.
    ''' </summary>
    Public Shared Function StandardDate(d As DateTime, bWithTime As Boolean) As String
        Dim sRet As String = d.ToString("dd/MM/yyyy")
        If bWithTime Then
            sRet += (" " + d.ToString("HH:mm:ss"))
        End If
        Return sRet
    End Function
    Public Shared Function ShortReadableDate(d As DateTime) As String
        ' Two-digit day, the culture's abbreviated month name, then the year minus 2000 as two
        ' digits; years before 2000 come out negative, for example "-01".
        Dim sRet As String = d.ToString("ddMMM") + (d.Year - 2000).ToString("00")
        Return sRet
    End Function
    Public Shared Function ShortReadableTimeAndDate(d As DateTime) As String
        ' The same layout as ShortReadableDate, preceded by a 24-hour HHmm time.
        Dim sRet As String = d.ToString("HHmm") + d.ToString("ddMMM") + (d.Year - 2000).ToString("00")
        Return sRet

    End Function
    ''' <summary>
    ''' Produces exactly the same text as ShortReadableDate.
    ''' </summary>
    Public Shared Function LongReadableDate(d As DateTime) As String
        Dim sRet As String = d.ToString("ddMMM") + (d.Year - 2000).ToString("00")
        Return sRet
    End Function
    Public Shared Function SQLDate(d As DateTime, bWithTime As Boolean) As String
        ' Year-month-day order with literal dashes. The time part still uses the culture's time
        ' separator.
        Dim sRet As String = d.ToString("yyyy-MM-dd")
        If bWithTime Then
            sRet += (" " + d.ToString("HH:mm:ss"))
        End If
        Return sRet
    End Function
    Public Shared Function StandardURLDate(d As DateTime) As String
        ' Month comes before day, the reverse of StandardDate.
        Dim sRet As String = d.ToString("MM/dd/yyyy HH:mm:ss")
        Return sRet
    End Function
    Public Shared Function FixedFontSize(emSize As Single) As Single
        ' Font sizes are doubled on a PC and left unchanged on CE.
        If isPC() = True Then Return emSize * 2
        Return emSize
    End Function
    Public Shared Function GetAppVer() As String
        Dim app_Ver As String = ""
        ' Only Major.Minor.Build are used; the revision number is left out.
        app_Ver = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build
        Return app_Ver
    End Function
    ''' <summary>
    ''' Returns the path unchanged if it is free. Otherwise any "(" suffix is cut from the name and
    ''' (1), (2), and so on are tried: "report(1).txt" existing leads to "report(2).txt". The file
    ''' is not created, so another writer could take the name first.
    ''' </summary>
    Public Shared Function MkUnique(sFile As String) As String
        Dim sTarget As String = sFile
        If File.Exists(sTarget) = False Then Return sTarget
        Dim sFolder As String = Path.GetDirectoryName(sFile)
        Dim sNameNoExt As String = Path.GetFileNameWithoutExtension(sFile)
        Dim sExt As String = Path.GetExtension(sFile)
        Dim iPar As Integer = sNameNoExt.LastIndexOf("(")
        If iPar > 0 Then sNameNoExt = sNameNoExt.Substring(0, iPar)
        Dim i As Integer = 0
        Do While File.Exists(sTarget)
            i += 1
            sTarget = sFolder + "\" + sNameNoExt + "(" + CStr(i) + ")" + sExt
        Loop
        Return sTarget
    End Function
    ''' <summary>
    ''' Appends a "(ddMMMHHmmss)" stamp without checking the file system, so two calls in the same
    ''' second return the same path.
    ''' </summary>
    Public Shared Function MkTimeStampedUnique(sFile As String)
        Dim sFolder As String = Path.GetDirectoryName(sFile)
        Dim sNameNoExt As String = Path.GetFileNameWithoutExtension(sFile)
        Dim sExt As String = Path.GetExtension(sFile)
        Dim sTarget As String = sFolder + "\" + sNameNoExt + "(" + Date.Now.ToString("ddMMMHHmmss") + ")" + sExt
        Return sTarget
    End Function
    ''' <summary>
    ''' Status comes from sibling files with the same base name. A .FIN file takes precedence over
    ''' .STS, and neither means "New".
    ''' </summary>
    Public Shared Function GetJobStatus(sJob As String) As String
        If File.Exists(Path.ChangeExtension(sJob, ".FIN")) Then Return "Finished"
        If File.Exists(Path.ChangeExtension(sJob, ".STS")) Then Return "Ongoing"
        Return "New"
    End Function
    ''' <summary>
    ''' The lower-cased seed "k-"+user+company is hashed by adding each character code times a
    ''' weight cycling 2..6 to 1010. User "a" with an empty company gives 107*2 + 45*3 + 97*4 = 737,
    ''' so the PIN is 1747. Any change to the seed, weights or constants changes every PIN.
    ''' </summary>
    Public Shared Function GeneratePIN(sCompany As String, sUser As String) As String
        'called from dialin form using the info obtained from JoinGroup and responding to NewGID event
        Dim lPin As Long = 1010
        Dim b, iMul, b1 As Integer
        Dim ch As Char
        Dim s As String = "K-" & sUser & sCompany 'NEVER CHANGE THE MEANING OF THIS SEED STRING
        s = s.ToLower
        For b = 0 To s.Length - 1
            iMul = (b Mod 5) + 2
            ch = CChar(s.Substring(b, 1))
            b1 = Convert.ToInt32(ch)
            lPin += (iMul * Convert.ToInt32(ch))
        Next
        ' Repeated subtraction brings any total above 9999 into 8643..9999. Totals start at 1010
        ' or more, so the result always has four digits.
        While lPin > 9999
            lPin -= 1357
        End While
        Return lPin.ToString("0000")
    End Function
    ''' <summary>
    ''' Returns True when the file is absent afterwards. Delete exceptions are swallowed, and
    ''' success is judged only by checking again whether the file exists.
    ''' </summary>
    Public Shared Function DeleteFile(sTarget As String) As Boolean
        If File.Exists(sTarget) = False Then Return True
        Try
            File.Delete(sTarget)
        Catch

        End Try

        If File.Exists(sTarget) Then Return False
        Return True
    End Function
    ''' <summary>
    ''' The source must exist. An existing target is removed first, and a target that cannot be
    ''' removed returns False before any copy is made.
    ''' </summary>
    Public Shared Function CopyFile(sSource As String, sTarget As String) As Boolean
        Try
            If File.Exists(sSource) = False Then Return False

            If File.Exists(sTarget) Then
                If DeleteFile(sTarget) = False Then Return False
            End If

            File.Copy(sSource, sTarget, True)
            If File.Exists(sTarget) = False Then Return False
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Works like CopyFile but moves the file, so an existing target is replaced and the source
    ''' name disappears.
    ''' </summary>
    Public Shared Function RenameFile(sSource As String, sTarget As String) As Boolean
        Try
            If File.Exists(sSource) = False Then Return False
            If File.Exists(sTarget) Then
                If DeleteFile(sTarget) = False Then Return False
            End If

            File.Move(sSource, sTarget)
            If File.Exists(sTarget) = False Then Return False
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A missing folder counts as success. Every match is attempted, and the result is False if any
    ''' one could not be deleted.
    ''' </summary>
    Public Shared Function DeleteFiles(sFolder As String, sWild As String) As Boolean
        Dim bRet As Boolean = True
        If Directory.Exists(sFolder) = False Then Return True
        Dim filePaths As String() = Directory.GetFiles(sFolder, sWild)
        For Each f In filePaths
            If DeleteFile(f) = False Then bRet = False
        Next
        Return bRet
    End Function
    Public Shared Function GenerateStartingFOID() As Long
        ' Whole seconds from the same DateSerial epoch that ToDate uses, measured in local time;
        ' CLng rounds fractional seconds.
        Dim lRet As Long = CLng(Date.Now.Subtract(DateSerial(2014, 1, 1)).TotalSeconds)
        'NOTE that this range Is only HALF!! CUZ referencing FOs have their FOID starting with a zero in lat 8 bytes
        Return lRet
    End Function
    Public Shared Sub logtofile(sLine As String)
        'NEVER LEAVE THIS TURNED ON: ONLY FOR DEBUG
        Dim sFile As String = getTempFolder() + "\K-Log.txt"
        ' AppendToFile's False is ignored, so a missing temp folder silently drops the entry.
        AppendToFile(sFile, StandardDate(Date.Now, True) + " : " + sLine)
    End Sub
    ''' <summary>
    ''' Adds every byte value of the file: bytes 1, 2 and 255 give 258. Byte order does not matter,
    ''' so swapping bytes keeps the same sum. An open failure returns -1.
    ''' </summary>
    Public Shared Function GetFileCheckSum(sFile As String) As Long
        Try
            Dim fs As BinaryReader = New BinaryReader(File.Open(sFile, FileMode.Open, FileAccess.Read))
            Dim qw As Long = 0
            Dim ub As Byte
            Do
                Try
                    ' ReadByte throws at end of file, and that exception is what ends the loop.
                    ub = fs.ReadByte()
                    qw += ub
                Catch
                    Exit Do 'expected eof
                End Try
            Loop
            fs.Close()
            Return qw
        Catch ex As Exception
            Return -1
        End Try
    End Function
    Public Shared Function GetStringCheckSum(s As String) As Integer
        Dim iRet As Integer = 0
        Try
            ' ASCII encoding replaces each character outside 7-bit ASCII with "?" (63) before
            ' summing.
            Dim abytes As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(s)
            For i As Integer = 0 To abytes.Length - 1
                ' The subtraction is done as Integer, so bytes below 20 contribute negative
                ' amounts; "A" (65) contributes 45 and an empty string gives 0.
                iRet += (abytes(i) - 20)
            Next
        Catch ex As Exception
            Return -1
        End Try
        Return iRet
    End Function
    Public Shared Function ReplaceExtendedChars(sText As String)
        'For mobile UI fonts that does not include special chars
        Dim s As String = sText
        ' Fractions get a leading space so "2½" becomes "2 1/2" instead of running the digits
        ' together.
        s = s.Replace("½", " 1/2")
        s = s.Replace("¼", " 1/4")
        s = s.Replace("¾", " 3/4")
        s = s.Replace("á", "a")
        s = s.Replace("ó", "o")
        s = s.Replace("–", "-") 'note this is actually a LONG dash
        Return s
    End Function
    ''' <summary>
    ''' Entries go into one .Err file per day in the temp folder, named by ShortReadableDate. On a
    ''' PC the file is then opened in Notepad, found by the system because the existence check is
    ''' off; on CE the error is only logged.
    ''' </summary>
    Public Shared Sub ShowError(sMsg As String)
        Dim sLogFile As String = getTempFolder() + "\" + ShortReadableDate(Date.Now) + ".Err"
        Dim sLine As String = "Error at " + StandardDate(Date.Now, True) + Environment.NewLine
        sLine += sMsg + Environment.NewLine + "---------------------------------"
        AppendToFile(sLogFile, sLine)
        If isPC() Then
            StartNewApp("notepad", sLogFile, False, False, False)
        End If
    End Sub
    Public Shared Function EncryptJFL(sFile As String) As Boolean
        Try
            Dim sJSON As String = ReadCompleteFile(sFile)
            ' Only text starting with "{" is encrypted, so a file that is already encrypted is
            ' refused and the method returns False.
            If sJSON.StartsWith("{") = False Then Return False
            Const v As String = "PLACEHOLDER_KEY!"
            Dim data As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(v)
            Dim alg As System.Security.Cryptography.SymmetricAlgorithm = _
            New System.Security.Cryptography.RijndaelManaged()
            ' Key and IV both come from the same constant's ASCII bytes. DecryptJFL must use
            ' exactly the same bytes, or existing files will no longer decrypt.
            alg.Key = data
            alg.IV = data
            Dim encryptor As System.Security.Cryptography.ICryptoTransform = alg.CreateEncryptor
            ' FileMode.Create truncates the file, which is acceptable because the plain text is
            ' already held in sJSON.
            Dim fsOut As Stream = New FileStream(sFile, FileMode.Create)
            Dim csEncryptData As Stream = New CryptoStream(fsOut, encryptor, System.Security.Cryptography.CryptoStreamMode.Write)
            Dim pwText As TextWriter = New StreamWriter(csEncryptData)
            pwText.Write(sJSON)
            ' Closing the writer flushes the final padded block through the CryptoStream and
            ' closes the underlying file.
            pwText.Close()
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function
    ''' <summary>
    ''' Reverses EncryptJFL in place. The decrypted text is written back only when it starts with
    ''' "{", so a plain or wrongly keyed file is left untouched and the method returns False; a
    ''' padding failure usually throws and is caught.
    ''' </summary>
    Public Shared Function DecryptJFL(sFile As String) As Boolean
        Dim fs As Stream = Nothing 'need to close if failed
        Try
            Const v As String = "PLACEHOLDER_KEY!"
            Dim data As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(v)
            Dim alg As System.Security.Cryptography.SymmetricAlgorithm = _
            New System.Security.Cryptography.RijndaelManaged()
            alg.Key = data
            alg.IV = data
            Dim decryptor As System.Security.Cryptography.ICryptoTransform = alg.CreateDecryptor()
            fs = New FileStream(sFile, FileMode.Open)
            Dim csDecryptData As Stream = _
              New CryptoStream(fs, _
              decryptor, System.Security.Cryptography.CryptoStreamMode.Read)
            Dim sr As TextReader = New StreamReader(csDecryptData)
            Dim sJSON As String = sr.ReadToEnd
            sr.Close()
            csDecryptData.Close()
            ' The stream must be closed before WriteCompleteFile reopens the same path for
            ' writing.
            fs.Close()
            If sJSON.StartsWith("{") = False Then Return False
            WriteCompleteFile(sFile, sJSON)
        Catch ex As Exception
            ' fs may still be open when decryption throws, and closing it releases the file for
            ' other callers.
            If fs Is Nothing = False Then
                fs.Close()
            End If
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Returns the battery percentage reported by the platform call; 255 means unknown in Win32,
    ''' and 0 is returned when the call fails.
    ''' </summary>
    Public Shared Function GetBatteryStrength() As Integer
        Dim powerStatus As SYSTEM_POWER_STATUS
        Dim powerStatusEx As SYSTEM_POWER_STATUS_EX
        If pelritoUtils.isPC() = True Then
            If GetSystemPowerStatus(powerStatus) = True Then
                Return powerStatus.BatteryLifePercent
            End If
        Else
            If GetSystemPowerStatusEx(powerStatusEx, True) = True Then
                Return powerStatusEx.BatteryLifePercent
            End If
        End If
        Return 0
    End Function
    Public Shared Function FixTypeDesc(iFixType As Integer) As String
        ' Codes 1 to 4 and 101 have labels; every other value, including 0 and negatives, gives
        ' "No Fix".
        Select Case iFixType
            Case 1
                Return "Atn"
            Case 2
                Return "Dif"
            Case 3
                Return "Flt"
            Case 4
                Return "Fix"
            Case 101
                Return "TS Fix"
            Case Else
                Return "No Fix"
        End Select
    End Function
    ''' <summary>
    ''' Wraps the text in single quotes and doubles any embedded quote, so it's becomes 'it''s'.
    ''' </summary>
    Public Shared Function sqlTextDelim(sText As String) As String
        If sText.Contains("'") Then
            Return "'" & sText.Replace("'", "''") & "'"
        End If
        Return "'" & sText & "'"
    End Function
End Class
