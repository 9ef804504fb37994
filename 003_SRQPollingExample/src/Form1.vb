Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cb_address.SelectedIndex = 21
    End Sub

    Private Sub button1_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles button1.Click
        ' The purpose of this example is to show you how to use the SRQ mask
        ' to customize when the instrument generates an SRQ interrupt

        If gpib.connected = False Then
            tb_reading.Text = gpib.error_description
            Exit Sub
        End If

        Dim address As Byte
        Dim poll_count As Integer = 0

        ' The box is editable, so the address is read from its text; text that isn't a whole number
        ' from 0 to 255 is shown as an invalid address, and nothing is sent.
        If Not Byte.TryParse(cb_address.Text, address) Then
            tb_reading.Text = "invalid address"
            Exit Sub
        End If
        tb_reading.Text = ""

        ' this sets the read timeout to 5 seconds (5000 milliseconds). For how, to see the 681 help file
        Call gpib.set_timeouts(5000, 100)

        ' when changing the configuration of the instrument is important to deassert the SRQ line, otherwise it my inadvertently generate
        ' an asynchronous interrupt. Clearing the status registers will deactive the SRQ line
        Call gpib.write(address, "*CLS")     ' clear the status registers
        Call gpib.write(address, "TRIG:SOURCE IMM")

        ' unmask bit 0 (operation complete) of the standard event status register. This will force the Status Byte register
        ' to assert the RQS / MSS bit (6) of the status byte lower layer when ever an operation complete message has
        ' been registered with the standard event status register.
        Call gpib.write(address, "*ESE 1")

        ' the standard event status register is ored into bit 5 of the status byte register. Below we are unmasking bit 5 of
        ' the service request mask (*SRE) which will trigger an SRQ interrupt when bit 5 of the servcie request mask is true.
        ' This logic is shown in the diagram "Status Byte - Generating Service Request System Configuration" in the help file.
        ' for this instrument it is located on   page 4-2 of the user guide.
        Call gpib.write(address, "*SRE 32")

        Call gpib.query(address, "*OPC?") ' query must be used to set the operation complete (this is similar to
        ' the *OPC which does not require a response). By setting operation complete bit 0 of the standard event status
        ' register, the standard event status register will be determined by the standard event status mask *ESE 1. And
        ' if it determined that the standard event status register is logically true, then the MSS/RQS
        ' bit will be set in the Status Byte.

        ' the settings below from now until the measurement is initialized I have just copied directly from the manual
        Call gpib.write(address, "CONF:VOLT:DC 10")

        ' An integration time of 100 power line cycles makes the reading slow, so the poll count
        ' reaches a visible size.
        Call gpib.write(address, "VOLT:DC:NPLC 100")

        ' initiate the measurement

        Call gpib.write(address, "INIT")
        ' This must follow INIT so the operation complete bit is set only once the measurement
        ' finishes. Through *ESE 1 and *SRE 32 that bit raises the SRQ.
        Call gpib.write(address, "*OPC")

        ' The loop ends when the SRQ line asserts or after 10 seconds, and it runs on the UI thread,
        ' so the form cannot repaint until then. Each check adds one to poll_count.
        Dim waiting As Stopwatch = Stopwatch.StartNew()
        Do While (gpib.srq_asserted = False)
            ' do nothing, just wait for the SRQ
            poll_count = poll_count + 1
            If waiting.ElapsedMilliseconds > 10000 Then
                tb_reading.Text = "no SRQ within 10 seconds"
                tb_poll_count.Text = Convert.ToString(poll_count)
                Exit Sub
            End If
        Loop

        ' This runs only after the SRQ, so the measurement is done when it is fetched.
        tb_reading.Text = gpib.query(address, "FETCH?")
        tb_poll_count.Text = Convert.ToString(poll_count)
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        gpib.close_connection()
    End Sub
End Class
