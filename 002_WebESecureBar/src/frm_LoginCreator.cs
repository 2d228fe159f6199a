/*
 * Offers to keep a login that the toolbar captured when a page's form was submitted. getURL is
 * called before ShowDialog with the page title and address, the user name and password typed,
 * and the names of the submit, user name and password inputs. The user names the profile and
 * keeps it on this computer (WebESecureLink.saveLoginAccount), on the e-Token
 * (WebESecureLink.saveLoginAccountToToken), or asks never to be offered this site again
 * (WebESecureLink.ExcludeURLforASK). WebESecureLink.SettingsDefaultProfileOnToken picks which
 * store is chosen at first.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace WebESecureBar
{
	public class frm_LoginCreator : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;

		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label lbl_Site;
		private System.Windows.Forms.Label lbl_UserName;
		private System.Windows.Forms.TextBox txt_Account;
		private System.Windows.Forms.RadioButton rdo_Computer;
		private System.Windows.Forms.RadioButton rdo_Token;
		private System.Windows.Forms.RadioButton rdo_Never;
		private System.Windows.Forms.Button btn_Save;
		private System.Windows.Forms.Button btn_Cancel;

		private WebESecureLink.loginElement le = new WebESecureLink.loginElement();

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
			this.lbl_UserName = new System.Windows.Forms.Label();
			this.txt_Account = new System.Windows.Forms.TextBox();
			this.rdo_Computer = new System.Windows.Forms.RadioButton();
			this.rdo_Token = new System.Windows.Forms.RadioButton();
			this.rdo_Never = new System.Windows.Forms.RadioButton();
			this.btn_Save = new System.Windows.Forms.Button();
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
			this.label1.Size = new System.Drawing.Size(110, 16);
			this.label1.TabIndex = 6;
			this.label1.Text = "Site";
			// 
			// lbl_Site
			// 
			this.lbl_Site.BackColor = System.Drawing.Color.Transparent;
			this.lbl_Site.ForeColor = System.Drawing.Color.White;
			this.lbl_Site.Location = new System.Drawing.Point(125, 12);
			this.lbl_Site.Name = "lbl_Site";
			this.lbl_Site.Size = new System.Drawing.Size(230, 30);
			this.lbl_Site.TabIndex = 7;
			// 
			// label2
			// 
			this.label2.BackColor = System.Drawing.Color.Transparent;
			this.label2.Font = new Font("Verdana", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((System.Byte)(0)));
			this.label2.ForeColor = System.Drawing.Color.White;
			this.label2.Location = new System.Drawing.Point(12, 47);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(110, 16);
			this.label2.TabIndex = 8;
			this.label2.Text = "User Name";
			// 
			// lbl_UserName
			// 
			this.lbl_UserName.BackColor = System.Drawing.Color.Transparent;
			this.lbl_UserName.ForeColor = System.Drawing.Color.White;
			this.lbl_UserName.Location = new System.Drawing.Point(125, 47);
			this.lbl_UserName.Name = "lbl_UserName";
			this.lbl_UserName.Size = new System.Drawing.Size(230, 16);
			this.lbl_UserName.TabIndex = 9;
			// 
			// label3
			// 
			this.label3.BackColor = System.Drawing.Color.Transparent;
			this.label3.Font = new Font("Verdana", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((System.Byte)(0)));
			this.label3.ForeColor = System.Drawing.Color.White;
			this.label3.Location = new System.Drawing.Point(12, 75);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(110, 16);
			this.label3.TabIndex = 10;
			this.label3.Text = "Account Name";
			// 
			// txt_Account
			// 
			this.txt_Account.Location = new System.Drawing.Point(125, 72);
			this.txt_Account.Name = "txt_Account";
			this.txt_Account.Size = new System.Drawing.Size(230, 20);
			this.txt_Account.TabIndex = 0;
			// 
			// rdo_Computer
			// 
			this.rdo_Computer.BackColor = System.Drawing.Color.Transparent;
			this.rdo_Computer.ForeColor = System.Drawing.Color.White;
			this.rdo_Computer.Location = new System.Drawing.Point(125, 102);
			this.rdo_Computer.Name = "rdo_Computer";
			this.rdo_Computer.Size = new System.Drawing.Size(230, 20);
			this.rdo_Computer.TabIndex = 1;
			this.rdo_Computer.Text = "Save Profile in this Computer";
			this.rdo_Computer.UseVisualStyleBackColor = false;
			// 
			// rdo_Token
			// 
			this.rdo_Token.BackColor = System.Drawing.Color.Transparent;
			this.rdo_Token.ForeColor = System.Drawing.Color.White;
			this.rdo_Token.Location = new System.Drawing.Point(125, 125);
			this.rdo_Token.Name = "rdo_Token";
			this.rdo_Token.Size = new System.Drawing.Size(230, 20);
			this.rdo_Token.TabIndex = 2;
			this.rdo_Token.Text = "Save Profile in E-Token";
			this.rdo_Token.UseVisualStyleBackColor = false;
			// 
			// rdo_Never
			// 
			this.rdo_Never.BackColor = System.Drawing.Color.Transparent;
			this.rdo_Never.ForeColor = System.Drawing.Color.White;
			this.rdo_Never.Location = new System.Drawing.Point(125, 148);
			this.rdo_Never.Name = "rdo_Never";
			this.rdo_Never.Size = new System.Drawing.Size(230, 20);
			this.rdo_Never.TabIndex = 3;
			this.rdo_Never.Text = "Never ask for this Site";
			this.rdo_Never.UseVisualStyleBackColor = false;
			// 
			// btn_Save
			// 
			this.btn_Save.BackColor = System.Drawing.Color.White;
			this.btn_Save.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Save.Location = new System.Drawing.Point(229, 180);
			this.btn_Save.Name = "btn_Save";
			this.btn_Save.Size = new System.Drawing.Size(60, 23);
			this.btn_Save.TabIndex = 4;
			this.btn_Save.Text = "&Save";
			this.btn_Save.UseVisualStyleBackColor = false;
			this.btn_Save.Click += new System.EventHandler(this.btn_Save_Click);
			// 
			// btn_Cancel
			// 
			this.btn_Cancel.BackColor = System.Drawing.Color.White;
			this.btn_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Cancel.Location = new System.Drawing.Point(295, 180);
			this.btn_Cancel.Name = "btn_Cancel";
			this.btn_Cancel.Size = new System.Drawing.Size(60, 23);
			this.btn_Cancel.TabIndex = 5;
			this.btn_Cancel.Text = "&Not Now";
			this.btn_Cancel.UseVisualStyleBackColor = false;
			this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
			// 
			// frm_LoginCreator
			// 
			this.AcceptButton = this.btn_Save;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.SteelBlue;
			this.ClientSize = new System.Drawing.Size(367, 215);
			this.Controls.Add(this.btn_Cancel);
			this.Controls.Add(this.btn_Save);
			this.Controls.Add(this.rdo_Never);
			this.Controls.Add(this.rdo_Token);
			this.Controls.Add(this.rdo_Computer);
			this.Controls.Add(this.txt_Account);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.lbl_UserName);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.lbl_Site);
			this.Controls.Add(this.label1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.KeyPreview = true;
			this.Name = "frm_LoginCreator";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Save Login Profile";
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frm_LoginCreator_KeyDown);
			this.Load += new System.EventHandler(this.frm_LoginCreator_Load);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		public frm_LoginCreator()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Takes the captured login. The profile is named after the page title, or after the
		/// site's domain when the page has no title.
		/// </summary>
		public void getURL(string title, string url, ref string user, ref string password, string submitField, string userField, string passwordField)
		{
			le.siteUrl = url;
			le.domainName = WebESecureLink.getDomainFromURL(url);
			le.userName = user;
			le.password = password;
			le.submitField = submitField;
			le.userNameField = userField;
			le.passwordField = passwordField;
			le.Serial = "";

			lbl_Site.Text = url;
			lbl_UserName.Text = user;
			txt_Account.Text = (title == null || title.Trim() == "") ? le.domainName : title.Trim();
			rdo_Token.Checked = WebESecureLink.SettingsDefaultProfileOnToken;
			rdo_Computer.Checked = !WebESecureLink.SettingsDefaultProfileOnToken;
		}

		private void frm_LoginCreator_Load(object sender, System.EventArgs e)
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
			le.accountName = txt_Account.Text.Trim();

			if (rdo_Never.Checked)
			{
				WebESecureLink.ExcludeURLforASK(le);
			}
			else if (rdo_Token.Checked)
			{
				le.IsInToken = true;
				WebESecureLink.saveLoginAccountToToken(le);
			}
			else
			{
				le.IsInToken = false;
				WebESecureLink.saveLoginAccount(le);
			}
			this.Close();
		}

		private void frm_LoginCreator_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				this.Close();
			}
		}
	}
}
