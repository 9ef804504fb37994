using System.Windows.Forms;
using GpibInterop;
using Xunit;

namespace Gpib.Tests
{
    public class SerialPollTests : BusTest
    {
        // Not connected, Form1_Load would end the test process; that path and Exit are tried by hand.
        [Fact]
        public void Start_keeps_the_window_when_the_controller_is_connected()
        {
            form = new SerialPoll.Form1();
            form.Show();
            Assert.True(form.Visible);
        }

        [Fact]
        public void Poll_appends_the_status_byte_of_the_instrument_requesting_service()
        {
            // These make instrument 22 request service: status byte 96 is 64 (request service)
            // plus 32 (event summary, fed by the completed operation).
            foreach (string command in new[] { "*CLS", "*ESE 1", "*SRE 32", "*OPC" })
                GpibNative.write(22, command);
            form = new SerialPoll.Form1();
            form.Show();
            Get<TextBox>("pollResults").Text = "earlier\r\n";

            Click("pollButton");
            Assert.True(Get<Timer>("timer").Enabled);
            Call("gpib_timer_Tick");

            Assert.Equal("earlier\r\nSerial Byte= 96; device service request= True\r\n", Get<TextBox>("pollResults").Text);
            Assert.False(Get<Timer>("timer").Enabled);

            // The poll took the request, so the next tick shows a message, with the timer stopped.
            bool? enabled_during_message = null;
            // The tick call blocks while that modal window is open; this timer fires inside its
            // message loop, closes the window and records the form's timer state at that moment.
            var closer = new Timer { Interval = 100 };
            closer.Tick += (sender, e) =>
            {
                foreach (Form open in Application.OpenForms)
                    if (open != form)
                    {
                        enabled_during_message = Get<Timer>("timer").Enabled;
                        open.Close();
                        break;
                    }
            };
            Click("pollButton");
            closer.Start();
            Call("gpib_timer_Tick");
            closer.Dispose();
            Assert.False(enabled_during_message);
        }
    }
}
