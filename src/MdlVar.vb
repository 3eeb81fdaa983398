''' <summary>
''' Holds program-wide shared state: stop flags such as Esp, reset and dataErr checked by motion
''' code, speed settings, and hzV, 200 slots written by macro assignments.
''' </summary>
Module MdlVar

    Public Log, tmpLog, subprgSms, reset, resetMsg As Boolean
    Public userArData() As System.Drawing.Point
    Public hindTool As Boolean
    Public Esp, EspMsg As Boolean
    Public speedStep As Short = 5
    Public scrawSpeed As Single = 4
    Public ncType As Short
    Public m_Pause As Boolean
    Public is_1024 As Boolean
    Public highSpeed As Boolean
    Public endPrg As Boolean
    Public dataErr As Boolean
    Public hzV(199) As Single

End Module
