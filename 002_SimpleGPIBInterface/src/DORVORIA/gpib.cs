/*
 * Declares static entry points into a native GPIB library, each bound by EntryPoint to one
 * exported function. Calls do not throw on failure; the caller checks error() or reads
 * error_description() after each call, as Form1 does. Connection, current address, timeouts and
 * terminator live inside the native library, not in this class, so these methods share that hidden
 * state.
 */
using System.Runtime.InteropServices;

namespace DORVORIA
{
    // this is a form of DORVORIA_GPIB library to create a canonical interface to the library
    // exposes the error code directly to the application
    public class gpib
    {
        /// <summary>
        /// Shared by every DllImport below, so all entry points resolve against the same native
        /// module and share its state.
        /// </summary>
        private const string dll_name = "MELRATRO_LABS_GPIB.dll";

        [DllImport(dll_name, EntryPoint = "connected")]
        public static extern bool connected();

        [DllImport(dll_name, EntryPoint = "close_connection")]
        public static extern void close_connection();

        /// <summary>
        /// The managed name error differs from the exported name gpib_error; only the EntryPoint
        /// value has to match the export.
        /// </summary>
        [DllImport(dll_name, EntryPoint = "gpib_error")]
        public static extern bool error();

        [DllImport(dll_name, EntryPoint = "error_description")]
        public static extern string error_description();

        [DllImport(dll_name, EntryPoint = "device_clear")]
        public static extern void device_clear(byte address);

        [DllImport(dll_name, EntryPoint = "get_address")]
        public static extern byte get_address();

        /// <summary>
        /// Both values are passed by reference for the library to fill; C# requires the caller to
        /// assign them before the call.
        /// </summary>
        [DllImport(dll_name, EntryPoint = "get_timeouts")]
        public static extern byte get_timeouts(ref int read_timeout, ref int write_timeout);

        [DllImport(dll_name, EntryPoint = "get_terminator")]
        public static extern byte get_terminator();

        /// <summary>
        /// Form1 passes either the command text, when it starts with a digit, or the selected
        /// address as two or more decimal digits.
        /// </summary>
        [DllImport(dll_name, EntryPoint = "group_trigger")]
        public static extern void group_trigger(string address_list);

        [DllImport(dll_name, EntryPoint = "local")]
        public static extern void local(byte address);

        [DllImport(dll_name, EntryPoint = "query")]
        public static extern string query(byte address, string command);

        [DllImport(dll_name, EntryPoint = "read")]
        public static extern string read(byte address);

        /// <summary>
        /// Form1 shows the returned byte as a decimal number.
        /// </summary>
        [DllImport(dll_name, EntryPoint = "serial_poll")]
        public static extern byte serial_poll(byte address);

        [DllImport(dll_name, EntryPoint = "set_address")]
        public static extern void set_address(byte address);

        [DllImport(dll_name, EntryPoint = "set_led_green")]
        public static extern void set_led_green();

        [DllImport(dll_name, EntryPoint = "set_led_off")]
        public static extern void set_led_off();

        [DllImport(dll_name, EntryPoint = "set_led_red")]
        public static extern void set_led_red();

        /// <summary>
        /// Form1 passes the terminator combo index 0 to 3 unchanged.
        /// </summary>
        [DllImport(dll_name, EntryPoint = "set_terminator")]
        public static extern void set_terminator(byte terminator);

        /// <summary>
        /// Form1 passes milliseconds in multiples of 50, from 50 to 5000.
        /// </summary>
        [DllImport(dll_name, EntryPoint = "set_timeouts")]
        public static extern void set_timeouts(int read_timeout, int write_timeout);

        [DllImport(dll_name, EntryPoint = "srq_asserted")]
        public static extern bool srq_asserted();

        [DllImport(dll_name, EntryPoint = "version")]
        public static extern string version();

        [DllImport(dll_name, EntryPoint = "write")]
        public static extern void write(byte address, string command);
    }
}
