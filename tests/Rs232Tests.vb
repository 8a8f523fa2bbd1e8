''' <summary>The serial class on its own, on the unit's stand-in.</summary>
Public Class Rs232Tests

    <Fact>
    Public Sub CommEventStopsOnceTheUnitGoesAway()
        Dim events As Integer
        Dim serial As New Rs232()
        ' CommEvent is raised on the reader thread, so the count is incremented atomically.
        AddHandler serial.CommEvent, Sub(source, mask) Threading.Interlocked.Increment(events)
        Using unit As New Unit()
            serial.Port = 1
            serial.BaudRate = 9600
            serial.DataBit = 8
            serial.Timeout = 1000
            serial.Open()
            serial.EnableEvents()
            serial.Write("V")
            Assert.True(Threading.SpinWait.SpinUntil(Function() events > 0, 5000), "no reply from the unit")
        End Using
        ' Leaving the Using block kills the unit. After half a second the count must stand still,
        ' so no CommEvent comes once the device has gone.
        Threading.Thread.Sleep(500)
        Dim afterItWent As Integer = events
        Threading.Thread.Sleep(500)
        Dim later As Integer = events
        serial.Close()
        Assert.Equal(afterItWent, later)
    End Sub

End Class
