/*
 * Windows Forms front end that sends commands through the static gpib wrapper to the instrument
 * whose address is chosen or typed in the address box. Most actions follow one pattern: parse the
 * address as a byte, clear the result box, make one gpib call, show either the returned value or
 * gpib.error_description(), and finish with update_status to refresh the status strip. The
 * constructor fills the timeout lists and pushes the first timeouts and terminator to the library.
 * Write and query paths also remember the command text in the command list. A timer refreshes the
 * status every second.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using DORVORIA;

namespace Simple_GPIB_Interface
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// LED cycle state: 0 means the next click turns the LED off, 1 red, 2 green, after which
        /// it wraps back to 0.
        /// </summary>
        private byte g_led_status = 0;

        /// <summary>
        /// Timeouts are offered in 50 ms steps up to 5000 ms, so combo index i stands for (i+1)*50
        /// ms.
        /// </summary>
        private const int c_timeout_increment=50;
        private const int c_max_timeout=5000;

        public Form1()
        {
            InitializeComponent();

            cb_address.SelectedIndex=0;
            // Setting SelectedIndex raises SelectedIndexChanged, so this line already calls
            // set_terminator.
            cb_write_terminator.SelectedIndex=1; // default line_feed

            // i runs from 1 to 100 (5000/50+1 = 101 is excluded), giving the items "50" through
            // "5000".
            for (int i=1; i<c_max_timeout/c_timeout_increment+1; ++i) {
                cb_read_timeout.Items.Add(Convert.ToString(c_timeout_increment*i));
            }
            for (int i=1; i<c_max_timeout/c_timeout_increment+1; ++i) {
                cb_write_timeout.Items.Add(Convert.ToString(c_timeout_increment*i));
            }

            // This fires set_timeouts while the read list still has index -1, so that call sends a
            // read timeout of 0. The next line fires it again with 1000.
            cb_write_timeout.SelectedIndex=1; // default 100 ms
            cb_read_timeout.SelectedIndex=19;   // default 1000 ms

            // The two event-driven calls above have already sent these values; they are sent once
            // more here, and each call ends in update_status.
            set_timeouts();
            set_terminator();

            update_status();
        }

        // if not present, add command to the command combo list box
        private void update_command_list() {
            string cmd;
            bool found=false;
            cmd=cb_command.Text;
            // Scans every item, with no early exit, for an exact match with the current text.
            for (int i=0; i<cb_command.Items.Count; ++i) {
                if (((string)cb_command.Items[i])==cmd) found=true;
            }
            // found can only be true when the list has items, so this adds the text exactly when
            // no item matched, empty text included.
            if (!(found && cb_command.Items.Count>0)) cb_command.Items.Add(cmd);
        }

        private void update_status() {
            if (gpib.connected()) {
                // When the library reports a connection, the status strip shows its version
                // string. Otherwise it shows the error text and the result box is cleared, which
                // the one-second timer repeats while disconnected.
                lb_status.Text=gpib.version();
            } else {   // error
                lb_status.Text=gpib.error_description();
                tb_result.Text="";
            }
        }

        // writes a command to the instrument based on the address specified and updates status
        private void execute_write() {
            string cmd;
            byte address;

            cmd=cb_command.Text;
            // The address box is editable; text that isn't a whole number from 0 to 255 is shown
            // as an invalid address, and nothing is sent.
            if (!byte.TryParse(cb_address.Text,out address)) { tb_result.Text="invalid address"; return; }
            tb_result.Text="";
            gpib.write(address,cmd);
            // The library's error text is shown after every write, whether or not the write
            // failed.
            tb_result.Text=gpib.error_description();
            update_command_list();
            update_status();
        }

        // writes a command to the instrument based on the address specified and updates status
        private void bt_write_Click(object sender, EventArgs e) {
            execute_write();
        }

        // reads result from an instrument based on the address specified and updates status
        private void bt_read_Click(object sender, EventArgs e) {
            string result;
            byte address;

            if (!byte.TryParse(cb_address.Text,out address)) { tb_result.Text="invalid address"; return; }
            tb_result.Text="";
            result=gpib.read(address);
            // error() is checked directly after read, before any other gpib call, so it refers to
            // this read.
            if (gpib.error()) tb_result.Text=gpib.error_description();
            else tb_result.Text=result;
            update_status();
        }

        /// <summary>
        /// Shared by the QUERY, *IDN? and ERROR? buttons; it sends the command box text and shows
        /// the reply or the error text.
        /// </summary>
        private void execute_query() {
            string cmd;
            cmd=cb_command.Text;
            tb_result.Text="";
            string result;
            byte address;
            if (!byte.TryParse(cb_address.Text,out address)) { tb_result.Text="invalid address"; return; }
            result=gpib.query(address,cmd);
            if (gpib.error()) tb_result.Text=gpib.error_description();
            else tb_result.Text=result;
            update_command_list();
            update_status();
        }
        
        private void bt_query_Click(object sender, EventArgs e) {
            execute_query();
        }

        private void bt_clear_Click(object sender, EventArgs e) {
            byte address;

            if (!byte.TryParse(cb_address.Text,out address)) { tb_result.Text="invalid address"; return; }
            tb_result.Text="";
            gpib.device_clear(address);
            tb_result.Text=gpib.error_description();
            update_status();                
        }

        private void bt_POLL_Click(object sender, EventArgs e) {
            string result;
            byte address;

            if (!byte.TryParse(cb_address.Text,out address)) { tb_result.Text="invalid address"; return; }
            tb_result.Text="";
            // The returned byte is shown as decimal text, e.g. 64 becomes "64".
            result=Convert.ToString(gpib.serial_poll(address));
            if (gpib.error()) tb_result.Text=gpib.error_description();
            else tb_result.Text=result;
            update_status();                            
         }

        private void bt_SRQ_Click(object sender, EventArgs e) {
            bool state;
            byte address;

            if (!byte.TryParse(cb_address.Text,out address)) { tb_result.Text="invalid address"; return; }
            tb_result.Text="";
            // srq_asserted takes no address, so the address parse above only decides whether the
            // call is made.
            state=gpib.srq_asserted();
            if (gpib.error()) {
                tb_result.Text=gpib.error_description();
            } else {
                if (state) {
                    tb_result.Text="SRQ asserted";
                } else tb_result.Text="SRQ not asserted";
            }
            update_status();                                        
        }

        private void set_timeouts() {
            int read_timeout,write_timeout;
            // Index to milliseconds: index 19 gives (19+1)*50 = 1000, index 1 gives 100.
            read_timeout=(cb_read_timeout.SelectedIndex+1)*c_timeout_increment;
            write_timeout=(cb_write_timeout.SelectedIndex+1)*c_timeout_increment;
            tb_result.Text="";
            gpib.set_timeouts(read_timeout,write_timeout);
            tb_result.Text=gpib.error_description();
            update_status();
        }

        private void set_terminator() {
            int terminator;
            // The index order matches the list: 0 none, 1 line feed, 2 carriage return, 3 cr_lf.
            terminator=cb_write_terminator.SelectedIndex;
            gpib.set_terminator(Convert.ToByte(terminator));
            tb_result.Text=gpib.error_description();
            update_status();
        }

        private void cb_read_timeout_SelectedIndexChanged(object sender, EventArgs e) {
            set_timeouts();
        }

        private void cb_write_timeout_SelectedIndexChanged(object sender, EventArgs e) {
            set_timeouts();
        }

        private void cb_write_terminator_SelectedIndexChanged(object sender, EventArgs e) {
            set_terminator();
        }

        /// <summary>
        /// Called every 1000 ms, as set in the designer, so a lost connection shows up within about
        /// a second.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e) {
            update_status();
        }

        private void bt_local_Click(object sender, EventArgs e) {
            byte address;

            if (!byte.TryParse(cb_address.Text,out address)) { tb_result.Text="invalid address"; return; }
            tb_result.Text="";
            gpib.local(address);
            tb_result.Text=gpib.error_description();
            update_status();
        }

        private void bt_trigger_Click(object sender, EventArgs e) {
            string cmd;
            byte address;

            cmd=cb_command.Text;
            if (!byte.TryParse(cb_address.Text,out address)) { tb_result.Text="invalid address"; return; }
            tb_result.Text="";
            // Codes 48 to 57 are the characters '0' to '9'. If the text does not start with a
            // digit, the selected address is used as at least two digits: 5 becomes "05", 12 stays
            // "12".
            if (cmd.Length==0 || ((byte)cmd[0])<48 || ((byte)cmd[0])>57) { // if command starts with a digit, keep it, otherwise use the address
                if (address<10) cmd="0"; else cmd="";
                cmd+=Convert.ToString(address);
            }
            gpib.group_trigger(cmd);
            tb_result.Text=gpib.error_description();
            update_status();

        }

        // inserts *IDN? in the command buffer and execute
        private void bt_idn_Click(object sender, EventArgs e) {
            // Going through the command box means *IDN? is also added to the command list by
            // execute_query.
            cb_command.Text="*IDN?";
            execute_query();
        }

        // inserts *CLS in the command buffer and execute
        private void bt_cls_Click(object sender, EventArgs e) {
            cb_command.Text="*CLS";
            execute_write();
        }

        private void bt_error_Click(object sender, EventArgs e) {
            cb_command.Text="SYST:ERROR?";
            execute_query();            
        }

        private void bt_LED_Click(object sender, EventArgs e) {
            // Each click makes one library call and advances the state, so three clicks give off,
            // red, green.
            if (g_led_status==0) {
                gpib.set_led_off();
                g_led_status=1;                
            } else if (g_led_status==1) {
                gpib.set_led_red();
                g_led_status=2;                
            } else if (g_led_status==2) {
                gpib.set_led_green();
                g_led_status=0;                
            }
        }

        private void Form1_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Closes the native connection when the window closes, so the library is released
            // before the process ends.
            gpib.close_connection();
        }

    }
}
