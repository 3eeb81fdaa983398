' Keeps a usage count for the program in a log file in the Windows system folder and decides from
' it whether login is required. logfile makes a random "SN" serial and removes the older file
' name. It then calls checkReg to read and reconcile the registry settings under "simunclathe",
' and either creates the file, after wreg, or reads, validates and rewrites it. The count is the
' file's last line and grows by 64 per run, while a last line matching one of several fixed
' phrases marks a registered copy instead. Results go out through Used100, NeedntLog and the Log
' flag.
Option Strict Off

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Module UserLog
    Public Used100 As Boolean

    ''' <summary>
    ''' Shell folder identifiers for SHGetFolderPath; logfile passes CSIDL_SYSTEM.
    ''' </summary>
    Private Const CSIDL_ADMINTOOLS As Integer = &H30

    Private Const CSIDL_ALTSTARTUP As Integer = &H1D

    Private Const CSIDL_APPDATA As Integer = &H1A

    Private Const CSIDL_BITBUCKET As Integer = &HA

    Private Const CSIDL_CONTROLS As Integer = &H3

    Private Const CSIDL_COOKIES As Integer = &H21

    Private Const CSIDL_DESKTOP As Integer = &H0

    Private Const CSIDL_DESKTOPDIRECTORY As Integer = &H10

    Private Const CSIDL_FAVORITES As Integer = &H6

    Private Const CSIDL_FONTS As Integer = &H14

    Private Const CSIDL_HISTORY As Integer = &H22

    Private Const CSIDL_INTERNET As Integer = &H1

    Private Const CSIDL_INTERNET_CACHE As Integer = &H20

    Private Const CSIDL_LOCAL_APPDATA As Integer = &H1C

    Private Const CSIDL_DRIVES As Integer = &H11

    Private Const CSIDL_MYPICTURES As Integer = &H27

    Private Const CSIDL_NETHOOD As Integer = &H13

    Private Const CSIDL_NETWORK As Integer = &H12

    Private Const CSIDL_PRINTERS As Integer = &H4

    Private Const CSIDL_PRINTHOOD As Integer = &H1B

    Private Const CSIDL_PERSONAL As Integer = &H5

    Private Const CSIDL_PROGRAM_FILES As Integer = &H26

    Private Const CSIDL_PROGRAM_FILESX86 As Integer = &H2A

    Private Const CSIDL_PROGRAMS As Integer = &H2

    Private Const CSIDL_PROGRAM_FILES_COMMON As Integer = &H2B

    Private Const CSIDL_PROGRAM_FILES_COMMONX86 As Integer = &H2C

    Private Const CSIDL_RECENT As Integer = &H8

    Private Const CSIDL_SENDTO As Integer = &H9

    Private Const CSIDL_STARTMENU As Integer = &HB

    Private Const CSIDL_STARTUP As Integer = &H7

    Private Const CSIDL_SYSTEM As Integer = &H25

    Private Const CSIDL_SYSTEMX86 As Integer = &H29

    Private Const CSIDL_TEMPLATES As Integer = &H15

    Private Const CSIDL_PROFILE As Integer = &H28

    Private Const CSIDL_WINDOWS As Integer = &H24

    Private Const CSIDL_COMMON_ADMINTOOLS As Integer = &H2F

    Private Const CSIDL_COMMON_ALTSTARTUP As Integer = &H1E

    Private Const CSIDL_COMMON_APPDATA As Integer = &H23

    Private Const CSIDL_COMMON_DESKTOPDIRECTORY As Integer = &H19

    Private Const CSIDL_COMMON_DOCUMENTS As Integer = &H2E

    Private Const CSIDL_COMMON_FAVORITES As Integer = &H1F

    Private Const CSIDL_COMMON_PROGRAMS As Integer = &H17

    Private Const CSIDL_COMMON_STARTMENU As Integer = &H16

    Private Const CSIDL_COMMON_STARTUP As Integer = &H18

    Private Const CSIDL_COMMON_TEMPLATES As Integer = &H2D

    Private Const CSIDL_FLAG_Create As Integer = &H8000

    Private Const CSIDL_FLAG_DONT_VERIFY As Short = &H4000

    Private Const CSIDL_FLAG_MASK As Short = &HFF00S

    Private Const SHGFP_TYPE_CURRENT As Short = 0

    Private Const SHGFP_TYPE_DEFAULT As Short = 1

    ''' <summary>
    ''' This is the ANSI entry point, and a return of 0 means the path was written into lpszPath.
    ''' </summary>
    Declare Function SHGetFolderPath Lib "shfolder.dll" _
Alias "SHGetFolderPathA" (ByVal hWndOwner As Integer, _
ByVal nFolder As Integer, ByVal hToken As Integer, _
ByVal dwReserved As Integer, ByVal lpszPath As String) _
As Integer
    Public NeedntLog As Boolean
    Public sNumber As String
    Public regKey As String
    Public regKey2010 As String

    ''' <summary>
    ''' Fills a 255-character buffer and keeps the text before the first null character. When the
    ''' call does not return 0, the function ends without Return and yields Nothing.
    ''' </summary>
    Public Function GetFolderPath(ByRef hWndOwner As Integer, ByRef CSIDL As Integer) As String
        ' SHGetFolderPath ANSI version

        Dim sPath As String

        Dim s As String

        Dim nRet As Integer

        Dim slen As VB6.FixedLengthString


        slen = New VB6.FixedLengthString(255)

        nRet = SHGetFolderPath(hWndOwner, CSIDL, 0, 0, slen.Value)

        ' the result should be >= 0

        ' and the path should be retrieved successfully

        If nRet = 0 Then

            sPath = Left(slen.Value, InStr(slen.Value, vbNullChar) - 1)

            Return sPath

        End If

    End Function

    Public Sub logfile()
        Dim scmd, s As String
        Dim i As Integer
        Dim reged As String
        Dim year As Integer
        ''取随机数
        On Error GoTo logerr
        ' Int(Rnd*1000000) lies in 0..999999. Str adds a leading sign space, which Trim drops, so
        ' at most six digits remain.
        Randomize()
        sNumber = Trim(Left(Str(Int(Rnd(1) * 1000000)), 7))

        ' Pads on the left to six digits. Each branch yields length 6, so the later branches do
        ' not fire. For 4321 the result is "004321" and then "SN004321".
        If Len(sNumber) = 5 Then

            sNumber = "0" + sNumber


        End If
        If Len(sNumber) = 4 Then

            sNumber = "00" + sNumber


        End If
        If Len(sNumber) = 3 Then

            sNumber = "000" + sNumber


        End If
        If Len(sNumber) = 2 Then

            sNumber = "0000" + sNumber

        End If

        If Len(sNumber) = 1 Then

            sNumber = "00000" + sNumber

        End If

        sNumber = "SN" + sNumber

        Dim Lfile As Object = GetFolderPath(0, CSIDL_SYSTEM) + "\simnc.log"
        Dim OldLfile As Object = GetFolderPath(0, CSIDL_SYSTEM) + "\simunc.log"
        ''先删除旧版本的，如果有的话。
        If Dir(OldLfile, FileAttribute.Normal) <> "" Then
            Kill(OldLfile)
        End If

        ''读取登录到第一行单词进入字符串 s
        checkReg()
        If (Dir(Lfile, FileAttribute.Normal) = "") Then

            ' A missing file counts as a first run only if the 2010 setting was never written;
            ' otherwise wreg ends the program.
            wreg()
            If lostLog Then
                Log = False
                Exit Sub
            End If

            Log = True

            reged = "Don't forget these years:"

            ' The first count written is 64, meaning one run. WriteLine puts quotes around its
            ' line, unlike PrintLine, but only the first and last lines are read back.
            FileOpen(1, Lfile, OpenMode.Append)
            PrintLine(1, sNumber)
            PrintLine(1, reged)
            PrintLine(1, "**********1957*********************************")
            PrintLine(1, "**************1958*****************************")
            WriteLine(1, "******************1959*************************")
            PrintLine(1, "**********************1960*********************")


            PrintLine(1, "**************************1966-1976************")
            PrintLine(1, "***********************************1989********")
            PrintLine(1, 64)
            FileClose(1)

        Else


            FileOpen(2, Lfile, OpenMode.Input)

            ' The first line is kept as the serial, and the loop leaves s holding the last line,
            ' which is the count or a phrase.
            s = LineInput(2)
            sNumber = s
            While Not EOF(2)

                s = LineInput(2)

            End While
            FileClose(2)
            ' A last line equal to any of these fixed phrases marks a registered copy and skips
            ' counting.
            If s <> "Don't forget the day:June 4 1989" And s <> "Spring in 1989" And s <> "June 4,1989" And s <> "1989/6/4" And s <> "19890604" And s <> "1989/06/04" And s <> "1989.6.4" And s <> "1989年6月4日" And s <> "Remember the day:June 4,1989" And s <> "难忘的1989" Then

                If Not IsNumeric(s) Then
                    MsgBox("登录文件损坏，可按guest用户登录，有问题请与作者联系")
                    Log = False
                    Exit Sub
                End If

                ' A valid count is a positive multiple of 64, so a number such as 100 is rejected.
                If (CDbl(s) Mod 64) <> 0 Or CDbl(s) < 64 Then
                    MsgBox("登录文件损坏，可按guest用户登录，有问题请与作者联系")
                    Log = False
                    Exit Sub
                End If
                ' The file is rewritten in full with the count raised by 64. For s = 320, i is 384
                ' and usedTimes becomes 5, the runs counted before this one.
                i = CDbl(s) + 64
                FileOpen(2, Lfile, OpenMode.Output)
                PrintLine(2, sNumber)
                PrintLine(2, "Don't forget these years:")
                PrintLine(2, "**********1957*********************************")
                PrintLine(2, "**************1958*****************************")
                PrintLine(2, "******************1959*************************")
                PrintLine(2, "**********************1960*********************")


                PrintLine(2, "**************************1966-1976************")
                PrintLine(2, "***********************************1989********")
                PrintLine(2, i)
                FileClose(2)

                frmMain.usedTimes = (CDbl(s) / 64)
                ' 5120 is 80 × 64, the 80 runs named in the message. Past that count, or past 160
                ' in My.Settings.usedTimes, Used100 is set and Log is cleared.
                If CDbl(s) > 5120 Or My.Settings.usedTimes > 160 Then
                    Used100 = True

                    If My.Settings.usedTimes > 160 And My.Settings.usedTimes <= 162 Then
                        MsgBox("你使用本软件已超过80次，希望你对这个软件提出宝贵意见，同时向作者索取登录资料，" & vbCr & "现在起要求登录后使用，（你也可以采用guest方式登录）")
                    End If
                    ' The notice appears only while the stored count is 5184 or 5248, the two runs
                    ' after the limit, or while the settings count is above 160 and at most 162.
                    If CDbl(s) <= (5120 + 64 * 2) And CDbl(s) > 5120 Then
                        MsgBox("你使用本软件已超过80次，希望你对这个软件提出宝贵意见，同时向作者索取登录资料，" & vbCr & "现在起要求登录后使用，（你也可以采用guest方式登录）")
                    End If
                    Log = False
                Else
                    Log = True
                    Used100 = False

                End If
                NeedntLog = False
            Else
                NeedntLog = True
                Used100 = True
                frmMain.tmpIsReged = True
                Log = True
                MsgBox("欢迎使用数控车床通用模拟工具")
            End If
        End If
        Exit Sub


' Any runtime error in logfile, including file access errors, lands here and clears Log.
logerr:
        MsgBox("登录文件损坏，可按guest用户登录，有问题请与作者联系")
        Log = False

    End Sub
    ''' <summary>
    ''' Writes the 2010 settings only when they are absent. If they exist while the log file is
    ''' missing, the message is shown and End stops the program, so the lines after End never run. A
    ''' failure while saving also ends the program.
    ''' </summary>
    Public Sub wreg()

        Dim scmd As String

        On Error GoTo wrgerr
        If regKey2010 <> "noWrite2010" Then
            MsgBox("登录文件丢失！可按guest用户登录，有问题请与作者联系")


            End
            lostLog = True
            Exit Sub
        End If




        SaveSetting("simunclathe", "main", "ncname2010", "V4.0")
        SaveSetting("simunclathe", "main", "Beijing", "19890604")

        Exit Sub

wrgerr:

        MsgBox("系统设置失败！请暂时关闭防毒程序后重试")
        End

    End Sub
    ''' <summary>
    ''' Both settings are read with sentinel defaults. If the old key and the new key are both
    ''' present, the program ends. If only the old key is present, it is deleted and wreg writes the
    ''' new settings, which pass wreg's absence check.
    ''' </summary>
    Public Sub checkReg()
        regKey = GetSetting("simunclathe", "main", "ncname", "noWrite")
        regKey2010 = GetSetting("simunclathe", "main", "ncname2010", "noWrite2010")
        ''凡是V3及V4.0以上的程序，regkey中不应该有“gsk980”统一删除
        If regKey = "gsk980" And regKey2010 = "V4.0" Then
            MsgBox("程序错误，可能是由于启动旧版本而引起，有问题请与作者联系。")
            End
            Exit Sub
        End If
        If regKey = "gsk980" And regKey2010 = "noWrite2010" Then

            MsgBox("你已使用V4.0或以上版本，请删除以前旧版本或不再启动旧版本，否则可能引起版本混乱的错误。")

            DeleteSetting("simunclathe", "main", "ncname")
            wreg()
        End If


    End Sub
    Private lostLog As Boolean
End Module
