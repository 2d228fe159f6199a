/*
 * Shows the properties of the e-Token in slot WebESecureLink.Slot_No: its registration ID (the
 * serial passed through WebESecureLink.ParseInt), serial, label, the numbers of public and
 * private objects, and its free and total public memory.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace WebESecureBar
{
	public class frm_MyTokenProperties : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;

		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label lbl_Properties;
		private System.Windows.Forms.Button btn_Cancel;

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			this.label1 = new System.Windows.Forms.Label();
			this.lbl_Properties = new System.Windows.Forms.Label();
			this.btn_Cancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.BackColor = System.Drawing.Color.Transparent;
			this.label1.Font = new Font("Verdana", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((System.Byte)(0)));
			this.label1.ForeColor = System.Drawing.Color.White;
			this.label1.Location = new System.Drawing.Point(12, 12);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(150, 100);
			this.label1.TabIndex = 1;
			this.label1.Text = "Registration ID\r\nSerial\r\nLabel\r\nPublic Objects\r\nPrivate Objects\r\nMemory Free\r\nMemory Total";
			// 
			// lbl_Properties
			// 
			this.lbl_Properties.BackColor = System.Drawing.Color.Transparent;
			this.lbl_Properties.Font = new Font("Verdana", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((System.Byte)(0)));
			this.lbl_Properties.ForeColor = System.Drawing.Color.White;
			this.lbl_Properties.Location = new System.Drawing.Point(165, 12);
			this.lbl_Properties.Name = "lbl_Properties";
			this.lbl_Properties.Size = new System.Drawing.Size(200, 100);
			this.lbl_Properties.TabIndex = 2;
			// 
			// btn_Cancel
			// 
			this.btn_Cancel.BackColor = System.Drawing.Color.White;
			this.btn_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Cancel.Location = new System.Drawing.Point(305, 122);
			this.btn_Cancel.Name = "btn_Cancel";
			this.btn_Cancel.Size = new System.Drawing.Size(60, 23);
			this.btn_Cancel.TabIndex = 0;
			this.btn_Cancel.Text = "&Close";
			this.btn_Cancel.UseVisualStyleBackColor = false;
			this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
			// 
			// frm_MyTokenProperties
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.SteelBlue;
			this.ClientSize = new System.Drawing.Size(377, 157);
			this.Controls.Add(this.btn_Cancel);
			this.Controls.Add(this.lbl_Properties);
			this.Controls.Add(this.label1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.KeyPreview = true;
			this.Name = "frm_MyTokenProperties";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "E-Token Properties";
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frm_MyTokenProperties_KeyDown);
			this.Load += new System.EventHandler(this.frm_MyTokenProperties_Load);
			this.ResumeLayout(false);
		}

		public frm_MyTokenProperties()
		{
			InitializeComponent();
		}

		private void frm_MyTokenProperties_Load(object sender, System.EventArgs e)
		{
			WebESecureLink.DrawFormBackGround(this, Color.SteelBlue, Color.Black, 90);

			WebESecureLink.ET.GetTokenInfo(WebESecureLink.Slot_No);
			string serial = WebESecureLink.ET.Get_Serial().Trim();
			int free = WebESecureLink.ET.Get_PublicFreeMemory();
			int total = WebESecureLink.ET.Get_PublicTotalMemory();

			lbl_Properties.Text =
				WebESecureLink.ParseInt(serial.ToUpper()) + "\r\n" +
				serial + "\r\n" +
				WebESecureLink.ET.Get_Label() + "\r\n" +
				WebESecureLink.ET.GetPublicObjectCount() + "\r\n" +
				WebESecureLink.ET.GetPrivateObjectCount() + "\r\n" +
				(free / 1024) + " KB" + (total > 0 ? " ( " + (free * 100 / total) + "% )" : "") + "\r\n" +
				(total / 1024) + " KB";
		}

		private void btn_Cancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		private void frm_MyTokenProperties_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				this.Close();
			}
		}
	}
}
