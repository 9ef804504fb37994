/*
 * A small Windows Forms tool that serial-polls one GPIB device when asked. On load it exits if the
 * controller reports no connection. The Poll button only starts a timer, so the poll runs on the
 * next tick. Each tick switches the timer off again, so one click gives exactly one poll. That
 * tick polls address 22 only if SRQ is asserted, and appends the status byte to the results box.
 */
using System;
using System.Windows.Forms;
using GpibInterop;
namespace SerialPoll
{
   public class Form1 : System.Windows.Forms.Form 
   {
      public Form1()
      {
         InitializeComponent();
      }

     
      // ON_FORM_LOAD:
      private void Form1_Load(object sender, System.EventArgs e)
      {
         if( !GpibNative.connected() )
         {
            MessageBox.Show("Unable to connect to GPIB controller" );
            System.Environment.Exit(0);
         }
      }

      // ON_POLL_BUTTON_CLICK:
      private void pollButton_Click(object sender, System.EventArgs e)
      {  
         // With the 1000 ms interval set in InitializeComponent, the poll starts about a second
         // after the click.
         timer.Enabled = true;
      }

      // ON_EXIT_CLICK:
      private void exitButton_Click(object sender, System.EventArgs e)
      {  
         System.Environment.Exit(0);
      }   
      
      // ON_GPIB_TIMER:
      private void gpib_timer_Tick(object sender, System.EventArgs e)
      {  
         byte sb, address;
         bool ask_result;
         
         // Stopped first, on both branches, so no further tick runs while a message box is open.
         timer.Enabled = false;

         // The device address is fixed here; polling another instrument means changing this value.
         address = 22;

         if( GpibNative.srq_asserted() )
         {
            ask_result = false;
            sb  = GpibNative.serial_poll(address);

            // Bit 6 (0x40) is the request-service flag; for example, sb = 65 (0x41) gives true,
            // while sb = 1 gives false.
            if( (sb & 0x40) != 0 ) // monitor Requesting Service bit
            {
               ask_result = true;
            }

          
            // Text is concatenated, so results build up across clicks; "D" prints the byte in
            // decimal, such as 65.
            this.pollResults.Text = pollResults.Text + "Serial Byte= " +  sb.ToString("D") + "; device service request= " + ask_result.ToString() + "\r\n";
         } else
            MessageBox.Show( "No SRQ asserted" );
      }


		#region Windows Form Designer generated code

      // NOTE: The following procedure is required by the Windows Form Designer
      // It can be modified using the Windows Form Designer.  
      // Do not modify it using the code editor.
      private System.ComponentModel.IContainer components;
    
      private System.Windows.Forms.Button pollButton;
      private System.Windows.Forms.TextBox pollResults;
     
      private System.Windows.Forms.Label pollLabel;
      private System.Windows.Forms.Button exitButton;
      private System.Windows.Forms.Timer timer;
		
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            this.pollButton = new System.Windows.Forms.Button();
            this.pollResults = new System.Windows.Forms.TextBox();
            this.pollLabel = new System.Windows.Forms.Label();
            this.exitButton = new System.Windows.Forms.Button();
            this.timer = new System.Windows.Forms.Timer(this.components);
            this.SuspendLayout();
            // 
            // pollButton
            // 
            this.pollButton.Location = new System.Drawing.Point(16, 24);
            this.pollButton.Name = "pollButton";
            this.pollButton.Size = new System.Drawing.Size(128, 24);
            this.pollButton.TabIndex = 0;
            this.pollButton.Text = "Serial Poll Device(s)";
            this.pollButton.Click += new System.EventHandler(this.pollButton_Click);
            // 
            // pollResults
            // 
            this.pollResults.Location = new System.Drawing.Point(176, 24);
            this.pollResults.Multiline = true;
            this.pollResults.Name = "pollResults";
            this.pollResults.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.pollResults.Size = new System.Drawing.Size(296, 136);
            this.pollResults.TabIndex = 1;
            this.pollResults.Text = "";
            // 
            // pollLabel
            // 
            this.pollLabel.AutoSize = true;
            this.pollLabel.Location = new System.Drawing.Point(176, 8);
            this.pollLabel.Name = "pollLabel";
            this.pollLabel.Size = new System.Drawing.Size(53, 13);
            this.pollLabel.TabIndex = 2;
            this.pollLabel.Text = "Poll Results";
            // 
            // exitButton
            // 
            this.exitButton.Location = new System.Drawing.Point(16, 72);
            this.exitButton.Name = "exitButton";
            this.exitButton.Size = new System.Drawing.Size(128, 24);
            this.exitButton.TabIndex = 3;
            this.exitButton.Text = "Exit";
            this.exitButton.Click += new System.EventHandler(this.exitButton_Click);
            // 
            // timer
            // 
            this.timer.Interval = 1000;
            this.timer.Tick += new System.EventHandler(this.gpib_timer_Tick);
            // 
            // Form1
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(504, 182);
            this.Controls.Add(this.exitButton);
            this.Controls.Add(this.pollLabel);
            this.Controls.Add(this.pollResults);
            this.Controls.Add(this.pollButton);
            this.Location = new System.Drawing.Point(675, 340);
            this.Name = "Form1";
            this.Text = "SerialPoll";
            this.Load += new System.EventHandler(this.Form1_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion
	}
}
