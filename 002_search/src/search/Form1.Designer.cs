namespace search
{
	partial class Form1
	{
		/// <summary>
		/// Designer variable used to keep track of non-visual components.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		/// <summary>
		/// Disposes resources used by the form.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		#region Windows Form Designer generated code
		/// <summary>
		/// This method is required for Windows Forms designer support.
		/// Do not change the method contents inside the source code editor. The Forms designer might
		/// not be able to load this method if it was changed manually.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Form1));
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.kjData = new System.Windows.Forms.TextBox();
			this.button1 = new System.Windows.Forms.Button();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.sortsData = new System.Windows.Forms.TextBox();
			this.button2 = new System.Windows.Forms.Button();
			this.bdw = new System.Windows.Forms.RadioButton();
			this.dw = new System.Windows.Forms.RadioButton();
			this.tiqu = new System.Windows.Forms.GroupBox();
			this.button5 = new System.Windows.Forms.Button();
			this.button4 = new System.Windows.Forms.Button();
			this.is_xs = new System.Windows.Forms.CheckBox();
			this.extractData = new System.Windows.Forms.DataGridView();
			this.kjh = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.tq = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.button3 = new System.Windows.Forms.Button();
			this.wshu = new System.Windows.Forms.TextBox();
			this.label9 = new System.Windows.Forms.Label();
			this.label11 = new System.Windows.Forms.Label();
			this.qishu = new System.Windows.Forms.DomainUpDown();
			this.label1 = new System.Windows.Forms.Label();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.sortText = new System.Windows.Forms.TextBox();
			this.groupBox1.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.tiqu.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.extractData)).BeginInit();
			this.groupBox3.SuspendLayout();
			this.SuspendLayout();
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.kjData);
			this.groupBox1.Controls.Add(this.button1);
			this.groupBox1.Location = new System.Drawing.Point(13, 13);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(80, 466);
			this.groupBox1.TabIndex = 0;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "开奖号";
			// 
			// kjData
			// 
			this.kjData.Location = new System.Drawing.Point(6, 59);
			this.kjData.Multiline = true;
			this.kjData.Name = "kjData";
			this.kjData.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.kjData.Size = new System.Drawing.Size(60, 395);
			this.kjData.TabIndex = 1;
			// 
			// button1
			// 
			this.button1.Location = new System.Drawing.Point(12, 20);
			this.button1.Name = "button1";
			this.button1.Size = new System.Drawing.Size(54, 23);
			this.button1.TabIndex = 0;
			this.button1.Text = "粘贴";
			this.button1.UseVisualStyleBackColor = true;
			this.button1.Click += new System.EventHandler(this.butPaste);
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.sortsData);
			this.groupBox2.Controls.Add(this.button2);
			this.groupBox2.Controls.Add(this.bdw);
			this.groupBox2.Controls.Add(this.dw);
			this.groupBox2.Location = new System.Drawing.Point(101, 15);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(299, 324);
			this.groupBox2.TabIndex = 1;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "排序内容";
			// 
			// sortsData
			// 
			this.sortsData.Location = new System.Drawing.Point(6, 57);
			this.sortsData.Multiline = true;
			this.sortsData.Name = "sortsData";
			this.sortsData.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.sortsData.Size = new System.Drawing.Size(290, 262);
			this.sortsData.TabIndex = 4;
			// 
			// button2
			// 
			this.button2.Location = new System.Drawing.Point(165, 26);
			this.button2.Name = "button2";
			this.button2.Size = new System.Drawing.Size(51, 23);
			this.button2.TabIndex = 3;
			this.button2.Text = "粘贴";
			this.button2.UseVisualStyleBackColor = true;
			this.button2.TextChanged += new System.EventHandler(this.butPaste1);
			this.button2.Click += new System.EventHandler(this.butPaste1);
			// 
			// bdw
			// 
			this.bdw.AutoSize = true;
			this.bdw.Checked = true;
			this.bdw.Location = new System.Drawing.Point(85, 29);
			this.bdw.Name = "bdw";
			this.bdw.Size = new System.Drawing.Size(59, 16);
			this.bdw.TabIndex = 2;
			this.bdw.TabStop = true;
			this.bdw.Text = "不定位";
			this.bdw.UseVisualStyleBackColor = true;
			// 
			// dw
			// 
			this.dw.AutoSize = true;
			this.dw.Location = new System.Drawing.Point(32, 29);
			this.dw.Name = "dw";
			this.dw.Size = new System.Drawing.Size(47, 16);
			this.dw.TabIndex = 2;
			this.dw.Text = "定位";
			this.dw.UseVisualStyleBackColor = true;
			// 
			// tiqu
			// 
			this.tiqu.Controls.Add(this.button5);
			this.tiqu.Controls.Add(this.button4);
			this.tiqu.Controls.Add(this.is_xs);
			this.tiqu.Controls.Add(this.extractData);
			this.tiqu.Controls.Add(this.button3);
			this.tiqu.Controls.Add(this.wshu);
			this.tiqu.Controls.Add(this.label9);
			this.tiqu.Controls.Add(this.label11);
			this.tiqu.Controls.Add(this.qishu);
			this.tiqu.Controls.Add(this.label1);
			this.tiqu.Location = new System.Drawing.Point(406, 16);
			this.tiqu.Name = "tiqu";
			this.tiqu.Size = new System.Drawing.Size(283, 463);
			this.tiqu.TabIndex = 2;
			this.tiqu.TabStop = false;
			this.tiqu.Text = "提取";
			// 
			// button4
			// 
			this.button4.Location = new System.Drawing.Point(175, 17);
			this.button4.Name = "button4";
			this.button4.Size = new System.Drawing.Size(52, 21);
			this.button4.TabIndex = 18;
			this.button4.Text = "清空";
			this.button4.UseVisualStyleBackColor = true;
			this.button4.Click += new System.EventHandler(this.clearFun);
			// 
			// is_xs
			// 
			this.is_xs.AutoSize = true;
			this.is_xs.Location = new System.Drawing.Point(204, 45);
			this.is_xs.Name = "is_xs";
			this.is_xs.Size = new System.Drawing.Size(72, 16);
			this.is_xs.TabIndex = 17;
			this.is_xs.Text = "小数在前";
			this.is_xs.UseVisualStyleBackColor = true;
			// 
			// extractData
			// 
			this.extractData.AllowUserToAddRows = false;
			this.extractData.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight;
			this.extractData.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
									this.kjh,
									this.tq});
			this.extractData.Location = new System.Drawing.Point(6, 71);
			this.extractData.Name = "extractData";
			this.extractData.RowHeadersVisible = false;
			this.extractData.RowTemplate.Height = 23;
			this.extractData.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.extractData.Size = new System.Drawing.Size(271, 380);
			this.extractData.TabIndex = 16;
			// 
			// kjh
			// 
			this.kjh.HeaderText = "开奖号";
			this.kjh.Name = "kjh";
			this.kjh.Width = 85;
			// 
			// tq
			// 
			this.tq.HeaderText = "提取";
			this.tq.Name = "tq";
			this.tq.Width = 194;
			// 
			// button3
			// 
			this.button3.Location = new System.Drawing.Point(120, 17);
			this.button3.Name = "button3";
			this.button3.Size = new System.Drawing.Size(52, 21);
			this.button3.TabIndex = 15;
			this.button3.Text = "提取";
			this.button3.UseVisualStyleBackColor = true;
			this.button3.Click += new System.EventHandler(this.extract);
			// 
			// wshu
			// 
			this.wshu.Location = new System.Drawing.Point(45, 44);
			this.wshu.Name = "wshu";
			this.wshu.Size = new System.Drawing.Size(128, 21);
			this.wshu.TabIndex = 14;
			// 
			// label9
			// 
			this.label9.AutoSize = true;
			this.label9.Location = new System.Drawing.Point(10, 49);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(29, 12);
			this.label9.TabIndex = 8;
			this.label9.Text = "提取";
			// 
			// label11
			// 
			this.label11.AutoSize = true;
			this.label11.Location = new System.Drawing.Point(179, 49);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(17, 12);
			this.label11.TabIndex = 11;
			this.label11.Text = "位";
			// 
			// qishu
			// 
			this.qishu.Location = new System.Drawing.Point(66, 17);
			this.qishu.Name = "qishu";
			this.qishu.Size = new System.Drawing.Size(49, 21);
			this.qishu.TabIndex = 2;
			this.qishu.Text = "domainUpDown1";
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(7, 21);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(53, 12);
			this.label1.TabIndex = 0;
			this.label1.Text = "提取期数";
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.sortText);
			this.groupBox3.Location = new System.Drawing.Point(101, 346);
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.Size = new System.Drawing.Size(296, 133);
			this.groupBox3.TabIndex = 3;
			this.groupBox3.TabStop = false;
			this.groupBox3.Text = "排序";
			// 
			// sortText
			// 
			this.sortText.Location = new System.Drawing.Point(7, 21);
			this.sortText.Multiline = true;
			this.sortText.Name = "sortText";
			this.sortText.Size = new System.Drawing.Size(283, 106);
			this.sortText.TabIndex = 0;
			// 
			// button5
			// 
			this.button5.Location = new System.Drawing.Point(229, 18);
			this.button5.Name = "button5";
			this.button5.Size = new System.Drawing.Size(52, 21);
			this.button5.TabIndex = 19;
			this.button5.Text = "复制";
			this.button5.UseVisualStyleBackColor = true;
			this.button5.Click += new System.EventHandler(this.copeFun);
			// 
			// Form1
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(701, 485);
			this.Controls.Add(this.groupBox3);
			this.Controls.Add(this.tiqu);
			this.Controls.Add(this.groupBox2);
			this.Controls.Add(this.groupBox1);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "Form1";
			this.Text = "XY彩软位置统计工具";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.closeRun);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			this.tiqu.ResumeLayout(false);
			this.tiqu.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.extractData)).EndInit();
			this.groupBox3.ResumeLayout(false);
			this.groupBox3.PerformLayout();
			this.ResumeLayout(false);
		}
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.Button button1;
		private System.Windows.Forms.TextBox kjData;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.RadioButton dw;
		private System.Windows.Forms.RadioButton bdw;
		private System.Windows.Forms.Button button2;
		private System.Windows.Forms.GroupBox tiqu;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.DomainUpDown qishu;
		private System.Windows.Forms.TextBox wshu;
		private System.Windows.Forms.TextBox sortsData;
		private System.Windows.Forms.Button button3;
		private System.Windows.Forms.DataGridView extractData;
		private System.Windows.Forms.CheckBox is_xs;
		private System.Windows.Forms.Button button4;
		private System.Windows.Forms.GroupBox groupBox3;
		private System.Windows.Forms.TextBox sortText;
		private System.Windows.Forms.DataGridViewTextBoxColumn kjh;
		private System.Windows.Forms.DataGridViewTextBoxColumn tq;
		private System.Windows.Forms.Button button5;
		
		#endregion
	}
}
