/*
 * Backs up either the token's profiles or the computer's profiles to a file encrypted with a
 * password the user supplies. Each button first checks that there is data to back up. It then asks
 * for a password through frm_Password, which reports it in WebESecureLink.PasswordGiven, and asks
 * for a file name. Finally it wraps the XML in a root element and writes it with
 * RegToken.CODEC.EncWrite.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace WebESecureBar
{
	public class frm_BackUp : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;

		private System.Windows.Forms.Button btn_Cancel;
		private System.Windows.Forms.SaveFileDialog cdLG;
		private System.Windows.Forms.Button btn_BackUpEToken;
		private System.Windows.Forms.Button btn_BackUpWebESecure;

		private frm_Password mdl_frm_Password;

		private System.Windows.Forms.Label label1;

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
			this.btn_Cancel = new System.Windows.Forms.Button();
			this.cdLG = new System.Windows.Forms.SaveFileDialog();
			this.btn_BackUpEToken = new System.Windows.Forms.Button();
			this.btn_BackUpWebESecure = new System.Windows.Forms.Button();
			this.label1 = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// btn_Cancel
			// 
			this.btn_Cancel.BackColor = System.Drawing.Color.White;
			this.btn_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Cancel.Location = new System.Drawing.Point(274, 153);
			this.btn_Cancel.Name = "btn_Cancel";
			this.btn_Cancel.Size = new System.Drawing.Size(60, 23);
			this.btn_Cancel.TabIndex = 2;
			this.btn_Cancel.Text = "&Close";
			this.btn_Cancel.UseVisualStyleBackColor = false;
			this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
			// 
			// btn_BackUpEToken
			// 
			this.btn_BackUpEToken.BackColor = System.Drawing.Color.White;
			this.btn_BackUpEToken.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_BackUpEToken.Location = new System.Drawing.Point(120, 23);
			this.btn_BackUpEToken.Name = "btn_BackUpEToken";
			this.btn_BackUpEToken.Size = new System.Drawing.Size(214, 23);
			this.btn_BackUpEToken.TabIndex = 0;
			this.btn_BackUpEToken.Text = "        &BackUp E-Token Profiles";
			this.btn_BackUpEToken.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.btn_BackUpEToken.UseVisualStyleBackColor = false;
			this.btn_BackUpEToken.Click += new System.EventHandler(this.btn_BackUpEToken_Click);
			// 
			// btn_BackUpWebESecure
			// 
			this.btn_BackUpWebESecure.BackColor = System.Drawing.Color.White;
			this.btn_BackUpWebESecure.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_BackUpWebESecure.Location = new System.Drawing.Point(120, 85);
			this.btn_BackUpWebESecure.Name = "btn_BackUpWebESecure";
			this.btn_BackUpWebESecure.Size = new System.Drawing.Size(214, 23);
			this.btn_BackUpWebESecure.TabIndex = 1;
			this.btn_BackUpWebESecure.Text = "&BackUp Local Machine Profiles";
			this.btn_BackUpWebESecure.UseVisualStyleBackColor = false;
			this.btn_BackUpWebESecure.Click += new System.EventHandler(this.btn_BackUpWebESecure_Click);
			// 
			// label1
			// 
			this.label1.BackColor = System.Drawing.Color.Transparent;
			this.label1.Font = new Font("Verdana", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((System.Byte)(0)));
			this.label1.ForeColor = System.Drawing.Color.White;
			this.label1.Location = new System.Drawing.Point(9, 9);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(100, 170);
			this.label1.TabIndex = 41;
			this.label1.Text = "You should protect your backup with a password (Min 8 characters) for security reason.  Backup of E-Token can not be restored to Local Machine !";
			// 
			// frm_BackUp
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.SteelBlue;
			this.ClientSize = new System.Drawing.Size(346, 188);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.btn_BackUpWebESecure);
			this.Controls.Add(this.btn_BackUpEToken);
			this.Controls.Add(this.btn_Cancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.Name = "frm_BackUp";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Profile BackUp";
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frm_BackUp_KeyDown);
			this.Load += new System.EventHandler(this.frm_BackUp_Load);
			this.ResumeLayout(false);
		}

		public frm_BackUp()
		{
			InitializeComponent();
		}

		private void btn_Cancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		private void frm_BackUp_Load(object sender, System.EventArgs e)
		{
			WebESecureLink.DrawFormBackGround(this, Color.SteelBlue, Color.Black, 90);		
		}

		/// <summary>
		/// PasswordGiven is cleared before the dialog so an earlier entry cannot pass the length
		/// check. A password shorter than 8 characters after trimming ends the backup without a
		/// message.
		/// </summary>
		private void btn_BackUpEToken_Click(object sender, System.EventArgs e)
		{
			string strData=WebESecureLink.GetTokenLoginDataXML();

			if (strData.Trim()=="")
			{
				MessageBox.Show("No Profile Present in E-Token for Backup!");
				return;
			}

			mdl_frm_Password=new frm_Password();
			WebESecureLink.PasswordGiven="";
			mdl_frm_Password.GetPassword(true);
			mdl_frm_Password.ShowDialog();
			mdl_frm_Password.Dispose();

			if (WebESecureLink.PasswordGiven.Trim().Length < 8)
				return;
			
			cdLG.Filter="E-Token Profile BackUp File|*.TPB|All Files|*.*";
			cdLG.FileName= WebESecureLink.TokenSerial + ".TPB";

			if(cdLG.ShowDialog() != DialogResult.Cancel)
			{
				StringBuilder sb=new StringBuilder();

				sb.Append("<TokenBackUp>");
				sb.Append(WebESecureLink.GetTokenLoginDataXML());
				sb.Append("</TokenBackUp>");

				// Only the first 8 characters serve as the key, so a password of "harbor-light"
				// encrypts with "harbor-l". The data is read again here rather than taken from
				// strData, and the password is cleared after the write.
				RegToken.CODEC.EncWrite(cdLG.FileName,sb.ToString(),WebESecureLink.PasswordGiven.Substring(0, 8));
				WebESecureLink.PasswordGiven="";
				MessageBox.Show("BackUp Completed !" );
			}
		}

		/// <summary>
		/// Same flow for the computer profiles, with a WebESecureBackUp root and the .WPB
		/// extension; the default file name still uses the token serial.
		/// </summary>
		private void btn_BackUpWebESecure_Click(object sender, System.EventArgs e)
		{
			string strData=WebESecureLink.GetWebESecureLoginDataXML();

			if (strData.Trim()=="")
			{
				MessageBox.Show("No Profile Present for Backup!");
				return;
			}

			mdl_frm_Password=new frm_Password();
			WebESecureLink.PasswordGiven="";
			mdl_frm_Password.GetPassword(true);
			mdl_frm_Password.ShowDialog();
			mdl_frm_Password.Dispose();

			if (WebESecureLink.PasswordGiven.Trim().Length < 8)
				return;
			
			cdLG.Filter="Local Machine Profile BackUp File|*.WPB|All Files|*.*";
			cdLG.FileName= WebESecureLink.TokenSerial + ".WPB";

			if(cdLG.ShowDialog() != DialogResult.Cancel)
			{
				StringBuilder sb=new StringBuilder();

				sb.Append("<WebESecureBackUp>");
				sb.Append(WebESecureLink.GetWebESecureLoginDataXML());
				sb.Append("</WebESecureBackUp>");

				RegToken.CODEC.EncWrite(cdLG.FileName,sb.ToString(),WebESecureLink.PasswordGiven.Substring(0, 8));
				WebESecureLink.PasswordGiven="";
				MessageBox.Show("BackUp Completed !" );
			}
		}

		private void frm_BackUp_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				this.Close();
			}
		}
	}
}
