/*
 * Edits one login profile. GetData(le) is called before ShowDialog with the profile to edit. The
 * account name, user name and password are shown and, on Save, written back to the Login
 * element with the same Serial in the store the profile came from: the encrypted file
 * webEsecurePath\Meta\Data\<TokenSerial> when le.IsInToken is false, else the token object
 * labelled "ERUCES-e-BEW", which is deleted and created again with the new XML.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml;

namespace WebESecureBar
{
	public class frm_EditAccount : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;

		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label lbl_Site;
		private System.Windows.Forms.TextBox txt_Account;
		private System.Windows.Forms.TextBox txt_UserName;
		private System.Windows.Forms.TextBox txt_Password;
		private System.Windows.Forms.Button btn_Save;
		private System.Windows.Forms.Button btn_Cancel;

		private WebESecureLink.loginElement le;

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
			this.label2 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.lbl_Site = new System.Windows.Forms.Label();
			this.txt_Account = new System.Windows.Forms.TextBox();
			this.txt_UserName = new System.Windows.Forms.TextBox();
			this.txt_Password = new System.Windows.Forms.TextBox();
			this.btn_Save = new System.Windows.Forms.Button();
			this.btn_Cancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// lbl_Site
			// 
			this.lbl_Site.BackColor = System.Drawing.Color.Transparent;
			this.lbl_Site.ForeColor = System.Drawing.Color.White;
			this.lbl_Site.Location = new System.Drawing.Point(12, 9);
			this.lbl_Site.Name = "lbl_Site";
			this.lbl_Site.Size = new System.Drawing.Size(340, 16);
			this.lbl_Site.TabIndex = 5;
			// 
			// label1
			// 
			this.label1.BackColor = System.Drawing.Color.Transparent;
			this.label1.Font = new Font("Verdana", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((System.Byte)(0)));
			this.label1.ForeColor = System.Drawing.Color.White;
			this.label1.Location = new System.Drawing.Point(12, 37);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(110, 16);
			this.label1.TabIndex = 6;
			this.label1.Text = "Account Name";
			// 
			// label2
			// 
			this.label2.BackColor = System.Drawing.Color.Transparent;
			this.label2.Font = new Font("Verdana", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((System.Byte)(0)));
			this.label2.ForeColor = System.Drawing.Color.White;
			this.label2.Location = new System.Drawing.Point(12, 65);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(110, 16);
			this.label2.TabIndex = 7;
			this.label2.Text = "User Name";
			// 
			// label3
			// 
			this.label3.BackColor = System.Drawing.Color.Transparent;
			this.label3.Font = new Font("Verdana", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((System.Byte)(0)));
			this.label3.ForeColor = System.Drawing.Color.White;
			this.label3.Location = new System.Drawing.Point(12, 93);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(110, 16);
			this.label3.TabIndex = 8;
			this.label3.Text = "Password";
			// 
			// txt_Account
			// 
			this.txt_Account.Location = new System.Drawing.Point(125, 34);
			this.txt_Account.Name = "txt_Account";
			this.txt_Account.Size = new System.Drawing.Size(227, 20);
			this.txt_Account.TabIndex = 0;
			// 
			// txt_UserName
			// 
			this.txt_UserName.Location = new System.Drawing.Point(125, 62);
			this.txt_UserName.Name = "txt_UserName";
			this.txt_UserName.Size = new System.Drawing.Size(227, 20);
			this.txt_UserName.TabIndex = 1;
			// 
			// txt_Password
			// 
			this.txt_Password.Location = new System.Drawing.Point(125, 90);
			this.txt_Password.Name = "txt_Password";
			this.txt_Password.PasswordChar = '*';
			this.txt_Password.Size = new System.Drawing.Size(227, 20);
			this.txt_Password.TabIndex = 2;
			// 
			// btn_Save
			// 
			this.btn_Save.BackColor = System.Drawing.Color.White;
			this.btn_Save.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Save.Location = new System.Drawing.Point(226, 122);
			this.btn_Save.Name = "btn_Save";
			this.btn_Save.Size = new System.Drawing.Size(60, 23);
			this.btn_Save.TabIndex = 3;
			this.btn_Save.Text = "&Save";
			this.btn_Save.UseVisualStyleBackColor = false;
			this.btn_Save.Click += new System.EventHandler(this.btn_Save_Click);
			// 
			// btn_Cancel
			// 
			this.btn_Cancel.BackColor = System.Drawing.Color.White;
			this.btn_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Cancel.Location = new System.Drawing.Point(292, 122);
			this.btn_Cancel.Name = "btn_Cancel";
			this.btn_Cancel.Size = new System.Drawing.Size(60, 23);
			this.btn_Cancel.TabIndex = 4;
			this.btn_Cancel.Text = "&Cancel";
			this.btn_Cancel.UseVisualStyleBackColor = false;
			this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
			// 
			// frm_EditAccount
			// 
			this.AcceptButton = this.btn_Save;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.SteelBlue;
			this.ClientSize = new System.Drawing.Size(364, 157);
			this.Controls.Add(this.btn_Cancel);
			this.Controls.Add(this.btn_Save);
			this.Controls.Add(this.txt_Password);
			this.Controls.Add(this.txt_UserName);
			this.Controls.Add(this.txt_Account);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.lbl_Site);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.KeyPreview = true;
			this.Name = "frm_EditAccount";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Edit Profile";
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frm_EditAccount_KeyDown);
			this.Load += new System.EventHandler(this.frm_EditAccount_Load);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		public frm_EditAccount()
		{
			InitializeComponent();
		}

		public void GetData(WebESecureLink.loginElement le)
		{
			this.le = le;
			lbl_Site.Text = le.siteUrl;
			txt_Account.Text = le.accountName;
			txt_UserName.Text = le.userName;
			txt_Password.Text = le.password;
		}

		private void frm_EditAccount_Load(object sender, System.EventArgs e)
		{
			WebESecureLink.DrawFormBackGround(this, Color.SteelBlue, Color.Black, 90);
		}

		private void btn_Cancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		private void btn_Save_Click(object sender, System.EventArgs e)
		{
			if (txt_Account.Text.Trim() == "")
			{
				MessageBox.Show("Please enter an Account Name !", "Account Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				txt_Account.Focus();
				return;
			}

			string dataFile = WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial;
			XmlDocument xmlDoc = new XmlDocument();
			int tokenIndex = -1;

			if (le.IsInToken)
			{
				WebESecureLink.ET.GetTokenInfo(WebESecureLink.Slot_No);
				WebESecureLink.GetMaxRowNoInToken(ref xmlDoc, ref tokenIndex);
			}
			else
			{
				if (!File.Exists(dataFile))
					return;
				xmlDoc.LoadXml(RegToken.CODEC.EncRead(dataFile, WebESecureLink.TokenSerial));
			}

			foreach (XmlNode login in xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login"))
			{
				if (login.SelectSingleNode("Serial").InnerText == le.Serial)
				{
					login.SelectSingleNode("Account").InnerText = txt_Account.Text.Trim();
					login.SelectSingleNode("UserName").InnerText = txt_UserName.Text;
					login.SelectSingleNode("Password").InnerText = txt_Password.Text;
					break;
				}
			}

			if (le.IsInToken)
			{
				WebESecureLink.ET.DeleteObjectByIndex(tokenIndex, false);
				WebESecureLink.ET.CreateKey(false, "ERUCES-e-BEW", RegToken.CODEC.EncryptString(xmlDoc.OuterXml, WebESecureLink.TokenSerial));
			}
			else
			{
				RegToken.CODEC.EncWrite(dataFile, xmlDoc.OuterXml, WebESecureLink.TokenSerial);
			}
			this.Close();
		}

		private void frm_EditAccount_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				this.Close();
			}
		}
	}
}
