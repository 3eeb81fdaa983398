''' <summary>
''' Fills a help text on converting a CAM tool-path (.cls) file to G code. It explains which records
''' are read, what each becomes, how the two machining planes pick the X and Z coordinates, and the
''' two start-block options.
''' </summary>
Public Class frmUGHlp
    Private Sub frmUGHlp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The text maps each record to its block: tool change, spindle (G97 for RPM, G96
        ' otherwise), feed, rapid, linear, arc, thread, home and program end, noting the other
        ' radius and end words for one system.
        TextBox1.Text = "UG NX刀轨文件(.cls)转为G代码：" & vbCrLf & vbCrLf & _
            "打开.cls文件后点击《转为G代码文件》，按当前数控系统生成程序，《保存G代码文件》保存。" & vbCrLf & vbCrLf & _
            "读取的记录：" & vbCrLf & _
            "TOOLNO/n、TURRET/…,n：换刀程序段（如T0202、T22、T2 D2）；" & vbCrLf & _
            "SPINDL/RPM,n：M03 G97 Sn，其它单位为G96；" & vbCrLf & _
            "FEDRAT/MMPM,f 或 MMPR,f：每分钟或每转进给及F；" & vbCrLf & _
            "RAPID：下一个GOTO为G00快速移动；" & vbCrLf & _
            "GOTO/x,y,z：直线插补（X值按直径输出）；" & vbCrLf & _
            "CIRCLE/…：下一个GOTO为圆弧G02/G03，半径为R（西门子为CR=）；" & vbCrLf & _
            "THREAD/…,LEAD,l 或 PITCH,l：下一个GOTO为螺纹G32/G33，导程为l；" & vbCrLf & _
            "GOHOME/…：快速返回；END-OF-PATH：程序结束M30（西门子为M2）。" & vbCrLf & vbCrLf & _
            "加工平面：与UG NX中车床加工平面的设定一致，ZM_XM平面取第1、3个坐标为X、Z，" & vbCrLf & _
            "XM_YM平面取第2、1个坐标为X、Z。" & vbCrLf & _
            "加入主轴转动程序段：在程序开头写入所填的主轴指令（如M03 S950）。" & vbCrLf & _
            "加入换刀程序段：在程序开头写入所填的换刀指令，并略去文件中的换刀及主轴记录。"
    End Sub
End Class
