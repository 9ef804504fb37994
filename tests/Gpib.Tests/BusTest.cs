using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

// The forms and the stand-in's bus are shared by the whole process, so the tests run one at a time.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace Gpib.Tests
{
    /// <summary>
    /// Gives each test a bus of its own at power-on, and reaches the private controls and handlers
    /// of the form under test.
    /// </summary>
    public abstract class BusTest : IDisposable
    {
        readonly List<string> buses = new List<string>();
        protected Form form;

        protected BusTest()
        {
            DORVORIA.gpib.close_connection();
            NewBus();
        }

        /// <summary>Points the adapter's next opening at a new bus file, which is at power-on.</summary>
        protected void NewBus()
        {
            buses.Add(Path.GetTempFileName());
            Environment.SetEnvironmentVariable("GPIB_STUB_BUS", buses[buses.Count - 1]);
        }

        protected T Get<T>(string field)
        {
            return (T)form.GetType().GetField(field, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }

        protected void Click(string button)
        {
            Get<Button>(button).PerformClick();
        }

        protected void Call(string handler)
        {
            form.GetType().GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { form, EventArgs.Empty });
        }

        public void Dispose()
        {
            if (form != null) form.Close();
            // Mono's finalizer thread frees leftover Graphics through libgdiplus, which is not safe
            // while another thread draws; run those finalizers now, while no test is drawing.
            GC.Collect();
            GC.WaitForPendingFinalizers();
            DORVORIA.gpib.close_connection();
            buses.ForEach(File.Delete);
        }
    }
}
