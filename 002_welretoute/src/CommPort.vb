''' <summary>
''' Holds serial-port settings: port number, rate, data bits, stop bits, parity, RTS flag and
''' timeout. The parameterless constructor fills defaults of 1, 115200, 8, 1, 0, True and 30, and
''' the other copies its arguments unchecked.
''' </summary>
<Serializable()> _
Public Class CommPort
    Public comId As Integer
    Public comrate As Integer
    Public comDataBit As Integer
    Public comStopBit As Integer
    Public comParity As Integer
    Public comRtsEnable As Boolean
    Public timeOut As Integer

    Public Sub New()
        comId = 1
        comrate = 115200
        comDataBit = 8
        comStopBit = 1
        comParity = 0
        comRtsEnable = True
        timeOut = 30
    End Sub
    Public Sub New(id As Integer, rate As Integer, db As Integer, sb As Integer, pb As Integer, rts As Boolean, time As Integer)
        comId = id
        comrate = rate
        comDataBit = db
        comStopBit = sb
        comParity = pb
        comRtsEnable = rts
        timeOut = time
    End Sub
End Class
