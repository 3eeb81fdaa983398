''' <summary>
''' Tracks how often an unregistered copy runs and decides whether logging in is required. logFile
''' is the entry point: it returns early when the stored registration code equals regNumber of the
''' stored serial. Otherwise checkReg compares registry entries with a counter file in the system
''' folder. A first run stores a new serial through wreg and writeNewFile, while later runs read the
''' counter with readTimes. howManyTimes then compares that counter with My.Settings.usedTimes to
''' set Log. frmMain.usedTimes = 601 is the shared failure marker, and bomb can end the program at
''' random for heavy unregistered use.
''' </summary>
Public Class CLSLog
    ''' <summary>
    ''' Serial made by sNumber during a first run; wreg stores it in the registry and writeNewFile
    ''' puts it on the first line of the counter file.
    ''' </summary>
    Shared strSNNumber As String
    Dim prgnm As String
    Dim prgnmOld As String
    ''' <summary>
    ''' Counter read from the file plus one; it stays 0 on a first run, when readTimes is not
    ''' called.
    ''' </summary>
    Dim times As Long
    ''' <summary>
    ''' Keeps "1" when the counter file has only its first line, so readTimes then yields 2.
    ''' </summary>
    Dim strTimes As String = "1"
    Public Shared isReged As Boolean  'true 已注册
    Public Shared first40 As Boolean
    Public Sub logFile()   'CLSLog
        Dim SNnumberReg, RegNo As String
        SNnumberReg = GetSetting("simunclathe", "main", "SN", "noSN")
        RegNo = GetSetting("simunclathe", "main", "regN", "12345")

        ' "noSN" and "12345" are the defaults for missing entries, and wreg writes "12345" as a
        ' placeholder, so a copy counts as registered only once a real code has been saved.
        If SNnumberReg <> "noSN" And RegNo <> "12345" Then
            If RegNo = regNumber(SNnumberReg) Then
                isReged = True
                MdlVar.Log = True
                Exit Sub
            End If
        End If
        ' These paths must be set before checkReg, which tests whether prgnm exists.
        prgnm = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\simnc11.log"
        prgnmOld = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\simunc.log"
        If Dir(prgnmOld) <> "" Then Kill(prgnmOld)

        checkReg()      'CLSLog
        ' 601 means checkReg found inconsistent registry and file state; counting is skipped.
        If frmMain.usedTimes = 601 Then Log = False : Exit Sub
        If first40 = True Then
            wreg()
            writeNewFile(prgnm)
            ' On a first run times is 0, so the stored count is reset to keep the difference
            ' checked in howManyTimes small.
            If My.Settings.usedTimes > 1 Then My.Settings.usedTimes = 0 : My.Settings.Save()
        Else
            If Dir(prgnm) <> "" Then
                readTimes(prgnm)    'clslog
            End If
        End If
        howManyTimes()
    End Sub
    Sub writeNewFile(ByVal fn As String)    'CLSLog
        Dim str As String = "Don't forget these years:"
        FileOpen(1, fn, OpenMode.Append)
        PrintLine(1, strSNNumber)
        PrintLine(1, str)
        PrintLine(1, "**********1957*********************************")
        PrintLine(1, "**************1958*****************************")
        WriteLine(1, "******************1959*************************")
        PrintLine(1, "**********************1960*********************")
        PrintLine(1, "**************************1966-1976************")
        PrintLine(1, "***********************************1989********")
        ' readTimes takes the last line as the run count, so a new file starts at 1.
        PrintLine(1, "1")
        FileClose(1)
    End Sub
    Private Sub reWriteOldLog()  'clsLog
        Dim str As String = "Don't forget these years:"
        FileOpen(3, prgnmOld, OpenMode.Output)
        PrintLine(3, strSNNumber)
        PrintLine(3, str)
        PrintLine(3, "**********1957*********************************")
        PrintLine(3, "**************1958*****************************")
        WriteLine(3, "******************1959*************************")
        PrintLine(3, "**********************1960*********************")
        PrintLine(3, "**************************1966-1976************")
        PrintLine(3, "***********************************1989********")
        PrintLine(3, "2009")
        FileClose(3)
    End Sub
    Public Sub readTimes(ByVal fn As String)  'CLSLog
        FileOpen(2, fn, OpenMode.Input)
        ' The first line holds the serial and is skipped; the loop keeps only the last line.
        Dim mline = LineInput(2)
        Do Until EOF(2)
            strTimes = LineInput(2)
        Loop
        If IsNumeric(strTimes) Then
            times = Val(strTimes) + 1
            strTimes = Str(times)
            FileClose(2)
        End If
        'times当前计数；usedTimes历史计数
    End Sub
    Function sNumber() As String   'clsLog
        Dim SerialNumber As String
        Randomize()      ' Initialize random-number generator.
        ' Str puts a leading space before non-negative numbers; Left and Trim remove it.
        SerialNumber = Str(Int(Rnd() * 1000000))     ' Generate random value between 0 and 999999.
        SerialNumber = Trim(Left(SerialNumber, 7))
        ' Pads to six digits, so the result always has 8 characters, the length regNumber
        ' requires; for example 4321 becomes "SN004321".
        If Len(SerialNumber) = 5 Then SerialNumber = "0" + SerialNumber
        If Len(SerialNumber) = 4 Then SerialNumber = "00" + SerialNumber
        If Len(SerialNumber) = 3 Then SerialNumber = "000" + SerialNumber
        If Len(SerialNumber) = 2 Then SerialNumber = "0000" + SerialNumber
        If Len(SerialNumber) = 1 Then SerialNumber = "00000" + SerialNumber
        SerialNumber = "SN" + SerialNumber
        sNumber = SerialNumber
    End Function

    Sub checkReg()  'CLSLog
        UserLog.regKey = GetSetting("simunclathe", "main", "ncname", "noWrite")
        UserLog.regKey2010 = GetSetting("simunclathe", "main", "version", "noWrite2010") '40
        '首先检测到40ver，并且年份为2010之前，使用本代码40a 修改时间jan2010
        If UserLog.regKey <> "noWrite" And UserLog.regKey2010 = "V4.0.0.0" Then
            MsgBox("程序错误，可能是由于启动旧版本而引起,程序运行可能不正常！")
            frmMain.usedTimes = 601
            Exit Sub
        End If
        If UserLog.regKey2010 = "V4.0.0.0" Then  '第二次之后启动
            If Dir(prgnm) = "" Then
                MsgBox("数据文件受到非法修改，程序运行可能不正常！")
                frmMain.usedTimes = 601
                Exit Sub
            End If
        End If

        If UserLog.regKey2010 = "noWrite2010" Then      '只对2010年第一次启动V4.0 or later
            If Dir(prgnm) <> "" Then
                MsgBox("数据文件受到非法修改，程序运行可能不正常！")
                frmMain.usedTimes = 601
                Exit Sub
            End If
            ' Only the first-run case reaches here; first40 tells logFile to write the registry
            ' and a new counter file.
            first40 = True
            strSNNumber = sNumber()     'CLSLog
            'THIS version is 40a,delete earlier version afterwards
            If UserLog.regKey <> "noWrite" Then
                MsgBox("你已使用V4.0或以上版本，请删除以前旧版本或不再启动旧版本，否则可能引起版本混乱的错误。")
                DeleteSetting("simunclathe", "main", "ncname")
            End If
        End If
    End Sub
    Sub wreg()   'CLSLog
        ' A failed registry write shows a message and End terminates the whole program.
        On Error GoTo Err
        If UserLog.regKey2010 = "noWrite2010" Then
            SaveSetting("simunclathe", "main", "version", "V4.0.0.0")
            SaveSetting("simunclathe", "main", "SN", strSNNumber)
            SaveSetting("simunclathe", "main", "regN", "12345")
        End If
        Exit Sub
Err:    MsgBox("系统设置失败！请暂时关闭防病毒程序后重试")
        End
    End Sub
    Private Sub howManyTimes()  'CLSLog
        ' A gap of more than 5 between the settings count and the file count is treated as
        ' tampering. For example, a settings count of 10 with a file count of 9 gives times 10 and
        ' a gap of 0.
        Dim blocks As Short = Math.Abs(My.Settings.usedTimes - times)
        If blocks > 5 Then
            MsgBox("数据文件受到非法修改，程序运行可能不正常！")
            frmMain.usedTimes = 601
            ' Log is left as it was on this path.
            Exit Sub
        End If
        If My.Settings.usedTimes > 500 Then
            MsgBox("System data error!The program will run incorrectly!")
            frmMain.usedTimes = 601
            Log = False
        End If
        ' Above 80 uses, Log is always False. The message appears only for counts 81 to 84, and
        ' counts above 500 also set the failure marker first.
        If My.Settings.usedTimes > 80 Then
            If My.Settings.usedTimes > 80 And My.Settings.usedTimes <= 84 Then
                MsgBox("你使用本软件已超过80次，希望你对这个软件提出宝贵意见，同时向作者索取登录资料，" & vbCr &
                       "现在起要求登录后使用，（你也可以采用guest方式登录）")
                Log = False
            Else
                Log = False
            End If

        Else
            Log = True
        End If
    End Sub

    Shared Function regNumber(ByVal sNumber As String) As String 'clslog
        Dim userNumber As String
        Dim numSum As Integer
        Dim KeyNumber(6) As Integer
        Dim DogNumber As String
        userNumber = sNumber
        ' Input must look like sNumber output, "SN" plus six digits; any other length returns an
        ' empty string.
        If Len(userNumber) <> 8 Then
            MsgBox("It is wrong!")
            regNumber = ""
            Exit Function
        Else
            DogNumber = Right(userNumber, 6)
            Dim strReg As String = ""
            numSum = 0
            Dim i As Short
            ' Reads the five overlapping digit pairs into KeyNumber(0) to KeyNumber(4);
            ' KeyNumber(5) stays 0 and so becomes 65 below.
            For i = 1 To Len(DogNumber) - 1
                KeyNumber(i - 1) = Val(Mid(DogNumber, i, 2))
            Next i
            For i = 0 To 5
                ' The checks run in order, so a value raised here can still be raised by the third
                ' check. For example, "SN123456" gives pairs 12,23,34,45,56 and then
                ' 70,81,99,103,114,65. The weighted sum 81+198+309+456+325 is 1369, returned as
                ' "1369".
                If KeyNumber(i) < 65 And KeyNumber(i) > 6 Then KeyNumber(i) = KeyNumber(i) + 58
                If KeyNumber(i) <= 6 Then KeyNumber(i) = KeyNumber(i) + 65
                If KeyNumber(i) > 90 And KeyNumber(i) < 97 Then KeyNumber(i) = KeyNumber(i) + 7
                strReg = strReg + Chr(KeyNumber(i))

                numSum = numSum + KeyNumber(i) * i
            Next i
            ' The integer sum becomes the returned string; strReg does not affect the result.
            regNumber = numSum

        End If

    End Function
    Shared Function bomb(ByVal per As Single) As Boolean   'CLSLog
        bomb = False
        ' Active only from 900 uses on and only for unregistered copies; per is the chance of
        ' ending, from 0 to 1.
        If My.Settings.usedTimes < 900 Then Exit Function
        If isReged = True Then Exit Function
        Randomize()      ' Initialize random-number generator.
        Dim percent As Single = Rnd()
        If percent < per Then
            bomb = True
            ' End terminates the process, so True is never actually seen by a caller.
            MsgBox("System data error,The program will exit.Please run again!")
            End
        Else
            bomb = False
        End If
    End Function
End Class
