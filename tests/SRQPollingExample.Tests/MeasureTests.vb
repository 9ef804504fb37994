Public Class MeasureTests

    <Fact>
    Public Sub Measure_shows_the_reading_and_the_poll_count_and_leaves_the_instrument_requesting_service_or_stops_waiting()
        Dim bus As String = Path.GetTempFileName()
        gpib.close_connection()
        Environment.SetEnvironmentVariable("GPIB_STUB_BUS", bus)
        Environment.SetEnvironmentVariable("GPIB_STUB_VOLTS", "1.2345")
        Dim form As New Form1()
        form.Show()

        Control(form, "button1").PerformClick()

        Assert.Equal("+1.23450000E+00", Control(form, "tb_reading").Text)
        Assert.True(CInt(Control(form, "tb_poll_count").Text) > 0)
        Assert.Equal(CByte(96), gpib.serial_poll(22))

        'Nothing listens at a typed address 0, so no SRQ comes and the wait ends after 10 seconds.
        Control(form, "cb_address").Text = "0"
        Control(form, "button1").PerformClick()
        Assert.Equal("no SRQ within 10 seconds", Control(form, "tb_reading").Text)
        form.Close()
        File.Delete(bus)
    End Sub

    'The form's controls are Private WithEvents, which Visual Basic keeps as properties.
    Private Shared Function Control(form As Form1, name As String) As Object
        Return GetType(Form1).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function
End Class
