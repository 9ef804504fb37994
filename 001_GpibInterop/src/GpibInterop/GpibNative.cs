/*
 * Declares the entry points of a native GPIB controller library so managed code can call them
 * directly as static methods. Each extern forwards to the native export of the same name, except
 * error and Read, which are mapped explicitly to differently named exports. The class holds no
 * state of its own. Any current address, terminator or timeout settings sit behind the native
 * calls, so the get_ and set_ pairs both read and change that shared native setting. String
 * parameters and returns use the default P/Invoke marshalling, which is ANSI when no CharSet is
 * given.
 */
namespace GpibInterop
{
    public class GpibNative
    {
        /// <summary>
        /// Every import names this library, so it is loaded by the normal DLL search on the first
        /// call; if it is missing, that call throws DllNotFoundException.
        /// </summary>
        const string dll_name = "MELRATRO_LABS_GPIB.dll";

        [System.Runtime.InteropServices.DllImport(dll_name)]
        public static extern bool connected();

        [System.Runtime.InteropServices.DllImport(dll_name)]
        public static extern void close_connection();

        /// <summary>
        /// EntryPoint binds the managed name error to the native export gpib_error, so renaming the
        /// method does not change the symbol looked up.
        /// </summary>
        [System.Runtime.InteropServices.DllImport(dll_name, EntryPoint = "gpib_error")]
        public static extern bool error();

        [System.Runtime.InteropServices.DllImport(dll_name)]
        public static extern string error_description();

        [System.Runtime.InteropServices.DllImport(dll_name)]
        public static extern void device_clear( byte address);

        [System.Runtime.InteropServices.DllImport(dll_name)]
        public static extern byte get_address();

        /// <summary>
        /// Both ints are passed by reference, so the native side can write the read and write
        /// timeouts straight into the caller's variables.
        /// </summary>
        [System.Runtime.InteropServices.DllImport(dll_name)]
        public static extern byte get_timeouts( ref int read_timeout, ref int write_timeout );

        [System.Runtime.InteropServices.DllImport(dll_name)]
        public static extern byte get_terminator();

        [System.Runtime.InteropServices.DllImport(dll_name)]
        public static extern void group_trigger( string address_list ); 

        [System.Runtime.InteropServices.DllImport(dll_name)]
        public static extern void local( byte address ); 

        [System.Runtime.InteropServices.DllImport(dll_name)]
        public static extern string query( byte address, string command );
 
        /// <summary>
        /// The managed name is capitalised, so EntryPoint keeps the lookup on the lowercase export
        /// read.
        /// </summary>
        [System.Runtime.InteropServices.DllImport(dll_name, EntryPoint = "read")]
        public static extern string Read( byte address ); 
 
        [System.Runtime.InteropServices.DllImport(dll_name )]
        public static extern byte serial_poll(byte address );
 
        [System.Runtime.InteropServices.DllImport(dll_name )]
        public static extern void set_address(byte address);
 
        [System.Runtime.InteropServices.DllImport(dll_name )]
        public static extern void set_led_green();
 
        [System.Runtime.InteropServices.DllImport(dll_name )]
        public static extern void set_led_off();
 
        [System.Runtime.InteropServices.DllImport(dll_name )]
        public static extern void set_led_red();
 
        [System.Runtime.InteropServices.DllImport(dll_name )]
        public static extern void set_terminator( byte terminator );
 
        [System.Runtime.InteropServices.DllImport(dll_name )]
        public static extern void set_timeouts( int read_timeout, int write_timeout );
 
        [System.Runtime.InteropServices.DllImport(dll_name )]
        public static extern bool  srq_asserted();

        [System.Runtime.InteropServices.DllImport(dll_name )]
        public static extern string version();
 
        [System.Runtime.InteropServices.DllImport(dll_name )]
        public static extern void  write( byte address, string command );

    }
}
