namespace Simple_GPIB_Interface {
    partial class Form1 {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Form1));
            this.label1 = new System.Windows.Forms.Label();
            this.cb_address = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.tb_result = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.bt_write = new System.Windows.Forms.Button();
            this.bt_read = new System.Windows.Forms.Button();
            this.bt_query = new System.Windows.Forms.Button();
            this.bt_clear = new System.Windows.Forms.Button();
            this.bt_POLL = new System.Windows.Forms.Button();
            this.bt_SRQ = new System.Windows.Forms.Button();
            this.cb_read_timeout = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.cb_write_timeout = new System.Windows.Forms.ComboBox();
            this.cb_write_terminator = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.lb_status = new System.Windows.Forms.ToolStripStatusLabel();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.bt_local = new System.Windows.Forms.Button();
            this.bt_trigger = new System.Windows.Forms.Button();
            this.bt_idn = new System.Windows.Forms.Button();
            this.bt_cls = new System.Windows.Forms.Button();
            this.bt_error = new System.Windows.Forms.Button();
            this.bt_LED = new System.Windows.Forms.Button();
            this.cb_command = new System.Windows.Forms.ComboBox();
            this.statusStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(9, 11);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(54, 13);
            this.label1.TabIndex = 1;
            this.label1.Text = "Command";
            // 
            // cb_address
            // 
            this.cb_address.FormattingEnabled = true;
            this.cb_address.Items.AddRange(new object[] {
            "1",
            "2",
            "3",
            "4",
            "5",
            "6",
            "7",
            "8",
            "9",
            "10",
            "11",
            "12",
            "13",
            "14",
            "15",
            "16",
            "17",
            "18",
            "19",
            "20",
            "21",
            "22",
            "23",
            "24",
            "25",
            "26",
            "27",
            "28",
            "29",
            "30"});
            this.cb_address.Location = new System.Drawing.Point(350, 26);
            this.cb_address.Name = "cb_address";
            this.cb_address.Size = new System.Drawing.Size(59, 21);
            this.cb_address.TabIndex = 2;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(347, 10);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(45, 13);
            this.label2.TabIndex = 3;
            this.label2.Text = "Address";
            // 
            // tb_result
            // 
            this.tb_result.Location = new System.Drawing.Point(12, 69);
            this.tb_result.Name = "tb_result";
            this.tb_result.Size = new System.Drawing.Size(399, 20);
            this.tb_result.TabIndex = 4;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(12, 53);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(37, 13);
            this.label3.TabIndex = 5;
            this.label3.Text = "Result";
            // 
            // bt_write
            // 
            this.bt_write.Location = new System.Drawing.Point(12, 104);
            this.bt_write.Name = "bt_write";
            this.bt_write.Size = new System.Drawing.Size(61, 34);
            this.bt_write.TabIndex = 6;
            this.bt_write.Text = "WRITE";
            this.bt_write.UseVisualStyleBackColor = true;
            this.bt_write.Click += new System.EventHandler(this.bt_write_Click);
            // 
            // bt_read
            // 
            this.bt_read.Location = new System.Drawing.Point(82, 104);
            this.bt_read.Name = "bt_read";
            this.bt_read.Size = new System.Drawing.Size(61, 34);
            this.bt_read.TabIndex = 7;
            this.bt_read.Text = "READ";
            this.bt_read.UseVisualStyleBackColor = true;
            this.bt_read.Click += new System.EventHandler(this.bt_read_Click);
            // 
            // bt_query
            // 
            this.bt_query.Location = new System.Drawing.Point(149, 104);
            this.bt_query.Name = "bt_query";
            this.bt_query.Size = new System.Drawing.Size(61, 34);
            this.bt_query.TabIndex = 8;
            this.bt_query.Text = "QUERY";
            this.bt_query.UseVisualStyleBackColor = true;
            this.bt_query.Click += new System.EventHandler(this.bt_query_Click);
            // 
            // bt_clear
            // 
            this.bt_clear.Location = new System.Drawing.Point(216, 104);
            this.bt_clear.Name = "bt_clear";
            this.bt_clear.Size = new System.Drawing.Size(61, 34);
            this.bt_clear.TabIndex = 9;
            this.bt_clear.Text = "CLEAR";
            this.bt_clear.UseVisualStyleBackColor = true;
            this.bt_clear.Click += new System.EventHandler(this.bt_clear_Click);
            // 
            // bt_POLL
            // 
            this.bt_POLL.Location = new System.Drawing.Point(283, 104);
            this.bt_POLL.Name = "bt_POLL";
            this.bt_POLL.Size = new System.Drawing.Size(61, 34);
            this.bt_POLL.TabIndex = 10;
            this.bt_POLL.Text = "POLL";
            this.bt_POLL.UseVisualStyleBackColor = true;
            this.bt_POLL.Click += new System.EventHandler(this.bt_POLL_Click);
            // 
            // bt_SRQ
            // 
            this.bt_SRQ.Location = new System.Drawing.Point(350, 104);
            this.bt_SRQ.Name = "bt_SRQ";
            this.bt_SRQ.Size = new System.Drawing.Size(61, 34);
            this.bt_SRQ.TabIndex = 11;
            this.bt_SRQ.Text = "SRQ";
            this.bt_SRQ.UseVisualStyleBackColor = true;
            this.bt_SRQ.Click += new System.EventHandler(this.bt_SRQ_Click);
            // 
            // cb_read_timeout
            // 
            this.cb_read_timeout.FormattingEnabled = true;
            this.cb_read_timeout.Location = new System.Drawing.Point(12, 204);
            this.cb_read_timeout.Name = "cb_read_timeout";
            this.cb_read_timeout.Size = new System.Drawing.Size(131, 21);
            this.cb_read_timeout.TabIndex = 12;
            this.cb_read_timeout.SelectedIndexChanged += new System.EventHandler(this.cb_read_timeout_SelectedIndexChanged);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(12, 188);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(96, 13);
            this.label4.TabIndex = 13;
            this.label4.Text = "Read Timeout (ms)";
            // 
            // cb_write_timeout
            // 
            this.cb_write_timeout.FormattingEnabled = true;
            this.cb_write_timeout.Location = new System.Drawing.Point(149, 204);
            this.cb_write_timeout.Name = "cb_write_timeout";
            this.cb_write_timeout.Size = new System.Drawing.Size(128, 21);
            this.cb_write_timeout.TabIndex = 14;
            this.cb_write_timeout.SelectedIndexChanged += new System.EventHandler(this.cb_write_timeout_SelectedIndexChanged);
            // 
            // cb_write_terminator
            // 
            this.cb_write_terminator.FormattingEnabled = true;
            this.cb_write_terminator.Items.AddRange(new object[] {
            "none",
            "line feed",
            "carriage return",
            "cr_lf"});
            this.cb_write_terminator.Location = new System.Drawing.Point(283, 204);
            this.cb_write_terminator.Name = "cb_write_terminator";
            this.cb_write_terminator.Size = new System.Drawing.Size(126, 21);
            this.cb_write_terminator.TabIndex = 15;
            this.cb_write_terminator.SelectedIndexChanged += new System.EventHandler(this.cb_write_terminator_SelectedIndexChanged);
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(146, 188);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(95, 13);
            this.label5.TabIndex = 16;
            this.label5.Text = "Write Timeout (ms)";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(280, 188);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(85, 13);
            this.label6.TabIndex = 17;
            this.label6.Text = "Write Terminator";
            // 
            // statusStrip1
            // 
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.lb_status});
            this.statusStrip1.Location = new System.Drawing.Point(0, 236);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.Size = new System.Drawing.Size(422, 22);
            this.statusStrip1.TabIndex = 18;
            this.statusStrip1.Text = "statusStrip1";
            // 
            // lb_status
            // 
            this.lb_status.Name = "lb_status";
            this.lb_status.Size = new System.Drawing.Size(0, 17);
            // 
            // timer1
            // 
            this.timer1.Enabled = true;
            this.timer1.Interval = 1000;
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // bt_local
            // 
            this.bt_local.Location = new System.Drawing.Point(12, 144);
            this.bt_local.Name = "bt_local";
            this.bt_local.Size = new System.Drawing.Size(61, 34);
            this.bt_local.TabIndex = 19;
            this.bt_local.Text = "LOCAL";
            this.bt_local.UseVisualStyleBackColor = true;
            this.bt_local.Click += new System.EventHandler(this.bt_local_Click);
            // 
            // bt_trigger
            // 
            this.bt_trigger.Location = new System.Drawing.Point(82, 144);
            this.bt_trigger.Name = "bt_trigger";
            this.bt_trigger.Size = new System.Drawing.Size(61, 34);
            this.bt_trigger.TabIndex = 20;
            this.bt_trigger.Text = "TRIG";
            this.bt_trigger.UseVisualStyleBackColor = true;
            this.bt_trigger.Click += new System.EventHandler(this.bt_trigger_Click);
            // 
            // bt_idn
            // 
            this.bt_idn.Location = new System.Drawing.Point(149, 144);
            this.bt_idn.Name = "bt_idn";
            this.bt_idn.Size = new System.Drawing.Size(61, 34);
            this.bt_idn.TabIndex = 21;
            this.bt_idn.Text = "*IDN?";
            this.bt_idn.UseVisualStyleBackColor = true;
            this.bt_idn.Click += new System.EventHandler(this.bt_idn_Click);
            // 
            // bt_cls
            // 
            this.bt_cls.Location = new System.Drawing.Point(216, 144);
            this.bt_cls.Name = "bt_cls";
            this.bt_cls.Size = new System.Drawing.Size(61, 34);
            this.bt_cls.TabIndex = 22;
            this.bt_cls.Text = "*CLS";
            this.bt_cls.UseVisualStyleBackColor = true;
            this.bt_cls.Click += new System.EventHandler(this.bt_cls_Click);
            // 
            // bt_error
            // 
            this.bt_error.Location = new System.Drawing.Point(283, 144);
            this.bt_error.Name = "bt_error";
            this.bt_error.Size = new System.Drawing.Size(61, 34);
            this.bt_error.TabIndex = 23;
            this.bt_error.Text = "ERROR?";
            this.bt_error.UseVisualStyleBackColor = true;
            this.bt_error.Click += new System.EventHandler(this.bt_error_Click);
            // 
            // bt_LED
            // 
            this.bt_LED.Location = new System.Drawing.Point(350, 144);
            this.bt_LED.Name = "bt_LED";
            this.bt_LED.Size = new System.Drawing.Size(61, 34);
            this.bt_LED.TabIndex = 24;
            this.bt_LED.Text = "LED";
            this.bt_LED.UseVisualStyleBackColor = true;
            this.bt_LED.Click += new System.EventHandler(this.bt_LED_Click);
            // 
            // cb_command
            // 
            this.cb_command.FormattingEnabled = true;
            this.cb_command.Location = new System.Drawing.Point(12, 25);
            this.cb_command.Name = "cb_command";
            this.cb_command.Size = new System.Drawing.Size(331, 21);
            this.cb_command.TabIndex = 25;
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(422, 258);
            this.Controls.Add(this.cb_command);
            this.Controls.Add(this.bt_LED);
            this.Controls.Add(this.bt_error);
            this.Controls.Add(this.bt_cls);
            this.Controls.Add(this.bt_idn);
            this.Controls.Add(this.bt_trigger);
            this.Controls.Add(this.bt_local);
            this.Controls.Add(this.statusStrip1);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.cb_write_terminator);
            this.Controls.Add(this.cb_write_timeout);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.cb_read_timeout);
            this.Controls.Add(this.bt_SRQ);
            this.Controls.Add(this.bt_POLL);
            this.Controls.Add(this.bt_clear);
            this.Controls.Add(this.bt_query);
            this.Controls.Add(this.bt_read);
            this.Controls.Add(this.bt_write);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.tb_result);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.cb_address);
            this.Controls.Add(this.label1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "Form1";
            this.Text = "DORVORIA GPIB Interface";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.Form1_FormClosing);
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox cb_address;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox tb_result;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Button bt_write;
        private System.Windows.Forms.Button bt_read;
        private System.Windows.Forms.Button bt_query;
        private System.Windows.Forms.Button bt_clear;
        private System.Windows.Forms.Button bt_POLL;
        private System.Windows.Forms.Button bt_SRQ;
        private System.Windows.Forms.ComboBox cb_read_timeout;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.ComboBox cb_write_timeout;
        private System.Windows.Forms.ComboBox cb_write_terminator;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.StatusStrip statusStrip1;
        private System.Windows.Forms.ToolStripStatusLabel lb_status;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.Button bt_local;
        private System.Windows.Forms.Button bt_trigger;
        private System.Windows.Forms.Button bt_idn;
        private System.Windows.Forms.Button bt_cls;
        private System.Windows.Forms.Button bt_error;
        private System.Windows.Forms.Button bt_LED;
        private System.Windows.Forms.ComboBox cb_command;
    }
}
