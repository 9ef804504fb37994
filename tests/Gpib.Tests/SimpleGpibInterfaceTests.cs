using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using DORVORIA;
using Simple_GPIB_Interface;
using Xunit;

namespace Gpib.Tests
{
    public class SimpleGpibInterfaceTests : BusTest
    {
        /// <summary>
        /// dup and dup2 from the C library let the LED test point file descriptor 2, standard
        /// error, at a log file and then back again.
        /// </summary>
        [DllImport("libc")]
        static extern int dup(int fd);

        [DllImport("libc")]
        static extern int dup2(int fd, int fd2);

        string Result => Get<TextBox>("tb_result").Text;

        /// <summary>
        /// Opens a new form, then overwrites the address and command boxes, so the form's startup
        /// choice of address 1 does not apply.
        /// </summary>
        void Show(string address = "22", string command = "")
        {
            form = new Form1();
            form.Show();
            Get<ComboBox>("cb_address").Text = address;
            Get<ComboBox>("cb_command").Text = command;
        }

        static void SendEach(byte address, params string[] commands)
        {
            foreach (string command in commands)
                gpib.write(address, command);
        }

        [Fact]
        public void Start_selects_address_1_and_sends_the_default_terminator_and_timeouts()
        {
            int read_timeout = 0, write_timeout = 0;
            // The terminator and timeouts are first set to other values, so the assertions below
            // pass only if loading the form sends its own defaults.
            gpib.set_terminator(3);
            gpib.set_timeouts(50, 50);
            form = new Form1();
            form.Show();

            gpib.get_timeouts(ref read_timeout, ref write_timeout);
            Assert.Equal(new[] { 1000, 100 }, new[] { read_timeout, write_timeout });
            Assert.Equal(1, gpib.get_terminator());
            Assert.Equal("line feed", Get<ComboBox>("cb_write_terminator").Text);
            Assert.Equal("1", Get<ComboBox>("cb_address").Text);
            var status = Get<ToolStripStatusLabel>("lb_status");
            Assert.Equal(gpib.version(), status.Text);
            // Blanking the label and firing the tick by hand checks that the timer writes the
            // version again.
            status.Text = "";
            Call("timer1_Tick");
            Assert.Equal(gpib.version(), status.Text);
            Assert.True(Get<Timer>("timer1").Enabled);
            Assert.Equal(1000, Get<Timer>("timer1").Interval);
        }

        [Fact]
        public void Write_sends_the_command_to_the_chosen_address_and_lists_it_once()
        {
            Show("22", "*OPC");
            Click("bt_write");
            // Writing the same command a second time must not add a second list entry.
            Click("bt_write");

            Assert.Equal("no error", Result);
            // *ESR? reads 1, the operation-complete bit, which shows that *OPC reached address 22.
            Assert.Equal("1", gpib.query(22, "*ESR?"));
            Assert.Equal(new object[] { "*OPC" }, Get<ComboBox>("cb_command").Items.Cast<object>());
        }

        [Fact]
        public void Read_shows_the_queued_answer_then_the_error_when_nothing_is_queued()
        {
            Show();
            SendEach(22, "*OPC", "*ESR?");
            Click("bt_read");
            Assert.Equal("1", Result);

            // The first read took the only queued answer, so this one times out.
            Click("bt_read");
            Assert.Equal("read timeout: nothing to read from address 22", Result);
        }

        [Fact]
        public void Query_writes_then_reads_and_lists_the_command()
        {
            Show("22", "*ESR?");
            gpib.write(22, "*OPC");
            Click("bt_query");
            Assert.Equal("1", Result);
            // Reading the event status register clears it, so the repeated query gives 0.
            Click("bt_query");
            Assert.Equal("0", Result);
            Assert.Equal(new object[] { "*ESR?" }, Get<ComboBox>("cb_command").Items.Cast<object>());
        }

        [Fact]
        public void Clear_empties_the_instruments_output()
        {
            Show();
            gpib.write(22, "*IDN?");
            Click("bt_clear");

            Assert.Equal("no error", Result);
            // After the clear, reading the *IDN? answer fails, so the output queue was emptied.
            gpib.read(22);
            Assert.True(gpib.error());
        }

        [Fact]
        public void Poll_shows_the_status_byte_in_decimal()
        {
            Show();
            SendEach(22, "*ESE 1", "*SRE 32", "*OPC");
            Click("bt_POLL");
            Assert.Equal("96", Result);
        }

        [Fact]
        public void Srq_shows_whether_the_line_is_asserted()
        {
            Show();
            Click("bt_SRQ");
            Assert.Equal("SRQ not asserted", Result);

            SendEach(22, "*ESE 1", "*SRE 32", "*OPC");
            Click("bt_SRQ");
            Assert.Equal("SRQ asserted", Result);
        }

        [Fact]
        public void Local_returns_the_chosen_address_to_local()
        {
            Show();
            Click("bt_local");
            Assert.Equal("no error", Result);
        }

        [Fact]
        public void Trig_triggers_the_padded_address_or_the_addresses_in_the_command()
        {
            Show("5");
            // Both instruments are armed to wait for a bus trigger; a reading from FETCH? below
            // shows that the addressed one was triggered.
            foreach (byte address in new byte[] { 5, 22 })
                SendEach(address, "TRIG:SOURCE BUS", "VOLT:DC:NPLC 0", "INIT");

            Click("bt_trigger");
            Assert.Equal("no error", Result);
            Assert.Equal("+0.00000000E+00", gpib.query(5, "FETCH?"));

            // When the command box holds a number, the button triggers the address it names, 22,
            // rather than the chosen 5.
            Get<ComboBox>("cb_command").Text = "22";
            Click("bt_trigger");
            Assert.Equal("+0.00000000E+00", gpib.query(22, "FETCH?"));
        }

        [Fact]
        public void Idn_cls_and_error_buttons_put_their_command_in_the_box_and_run_it()
        {
            Show();
            Click("bt_idn");
            Assert.Equal("*IDN?", Get<ComboBox>("cb_command").Text);
            Assert.Equal("MELRATRO LABS,GPIB STAND-IN DMM,22,1.0", Result);

            // BOGUS queues an undefined-header error, which the error button then reads back.
            gpib.write(22, "BOGUS");
            Click("bt_error");
            Assert.Equal("-113,\"Undefined header\"", Result);

            // Another error is queued, then *CLS clears it, so the error query reports none.
            gpib.write(22, "BOGUS");
            Click("bt_cls");
            Assert.Equal("*CLS", Get<ComboBox>("cb_command").Text);
            Click("bt_error");
            Assert.Equal("+0,\"No error\"", Result);
        }

        [Fact]
        public void Led_clicks_set_off_red_green_then_off()
        {
            Show();
            string log = Path.GetTempFileName();
            // The original standard error is saved first and restored before the log file closes,
            // so later output does not go to a closed descriptor.
            int stderr = dup(2);
            using (var file = File.OpenWrite(log))
            {
                dup2((int)file.SafeFileHandle.DangerousGetHandle(), 2);
                for (int i = 0; i < 4; i++)
                    Click("bt_LED");
                dup2(stderr, 2);
            }
            Assert.Equal(new[] { "off", "red", "green", "off" }, File.ReadAllLines(log).Select(line => line.Split(' ').Last()));
            File.Delete(log);
        }

        [Fact]
        public void Timeout_choices_send_index_plus_one_times_50_ms()
        {
            int read_timeout = 0, write_timeout = 0;
            Show();
            // Index 3 gives a read timeout of (3 + 1) times 50 = 200 ms, and index 9 gives a write
            // timeout of (9 + 1) times 50 = 500 ms.
            Get<ComboBox>("cb_read_timeout").SelectedIndex = 3;
            Get<ComboBox>("cb_write_timeout").SelectedIndex = 9;

            gpib.get_timeouts(ref read_timeout, ref write_timeout);
            Assert.Equal(new[] { 200, 500 }, new[] { read_timeout, write_timeout });
        }

        [Fact]
        public void Terminator_choice_sends_its_index()
        {
            Show();
            // Unlike the timeouts, the terminator index is sent unchanged.
            Get<ComboBox>("cb_write_terminator").SelectedIndex = 3;
            Assert.Equal(3, gpib.get_terminator());
        }

        [Fact]
        public void Closing_the_window_releases_the_adapter()
        {
            Show();
            Get<ComboBox>("cb_write_terminator").SelectedIndex = 3;
            NewBus();
            form.Close();
            form = null;

            // Released, the adapter opens the new bus at its next call; still held, it keeps terminator 3.
            Assert.Equal(1, gpib.get_terminator());
        }

        [Fact]
        public void An_address_with_no_listener_or_no_number_shows_the_error()
        {
            // No instrument listens at address 31, and "x" is not a number, so each click must
            // report the error instead of sending.
            Show("31", "*IDN?");
            Click("bt_query");
            Assert.Equal("no listener at address 31", Result);

            Get<ComboBox>("cb_address").Text = "x";
            Click("bt_write");
            Assert.Equal("invalid address", Result);
        }
    }
}
