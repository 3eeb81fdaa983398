''' <summary>
''' Runs a called subprogram. It builds the subprogram's path from the folder of the program loaded
''' in frmMain.frmPrg1 and loads it into a new frmPrg held in frmMain.frmPrg_sub, then runs it
''' prgTimes times. The M98 flags on Line_GSK980New and Line_Gsk980 stay True during the calls and
''' are cleared on completion, reset or error.
''' </summary>
Public Class subPrg_980

    Public prgName As String            '子程序名称
    Public fullPrgName As String        '子程序全名
    Public prgTimes As Short           '调用次数
    Public returnNumb As Short          '返回行号 

    Sub main()
        Try

            Dim tempFile As String      '临时调用的全路径名
            Dim dirName As String '临时文件的目录部分
            Dim file1 As IO.FileInfo
            Dim i As Short             '累加变量

            '1。获取子程序全名
            tempFile = frmMain.frmPrg1.prgFileName
            file1 = My.Computer.FileSystem.GetFileInfo(tempFile)
            dirName = file1.DirectoryName
            fullPrgName = dirName + "\" + prgName

            ' If the bare name is missing, an extension is added by ncType: 0 adds .CNC, 3 adds
            ' .SPF, and other values keep the bare name.
            If IO.File.Exists(fullPrgName) = False Then
                If ncType = 0 Then fullPrgName = fullPrgName + ".CNC"
                If ncType = 3 Then fullPrgName = fullPrgName + ".SPF"
            End If

            If IO.File.Exists(fullPrgName) = False Then
                MsgBox("子程序" + fullPrgName + "不存在！")
                Exit Sub
            End If
            '2.执行子程序
            frmMain.frmPrg_sub = New frmPrg(fullPrgName)
            Line_GSK980New.M98 = True                        '调用子程序标志
            Line_Gsk980.M98 = True
            ' A prgTimes of zero or less skips the loop, so the subprogram is loaded but never
            ' run.
            For i = 1 To prgTimes               '循环执行该子程序
                frmMain.frmPrg_sub.runPrg()
                If (reset = True) Then
                    Line_GSK980New.M98 = False
                    Line_Gsk980.M98 = False
                    Exit Sub
                End If
            Next

            
            frmMain.frmPrg_sub = Nothing
            Line_GSK980New.M98 = False
            Line_Gsk980.M98 = False
        Catch ex As Exception
            Dim temp As String
            temp = ex.Message.ToString
            MsgBox(temp)
            ' The main program goes on outside the subprogram.
            frmMain.frmPrg_sub = Nothing
            Line_GSK980New.M98 = False
            Line_Gsk980.M98 = False
        End Try
    End Sub

End Class
