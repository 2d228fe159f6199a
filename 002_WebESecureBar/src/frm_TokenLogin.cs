/*
 * Asks for the e-Token password. The password opens the token in slot WebESecureLink.Slot_No
 * through WebESecureLink.ET.Login, and the token must then pass the registration check
 * WebESecureLink.IsRegisteredToken; only then is WebESecureLink.IsLoggedIn set, which callers
 * read after ShowDialog. A blank or wrong password is refused with a message.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace WebESecureBar
{
	public class frm_TokenLogin : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;

		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TextBox txt_Password;
		private System.Windows.Forms.Button btn_Login;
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
			this.txt_Password = new System.Windows.Forms.TextBox();
			this.btn_Login = new System.Windows.Forms.Button();
			this.btn_Cancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.BackColor = System.Drawing.Color.Transparent;
			this.label1.Font = new Font("Verdana", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((System.Byte)(0)));
			this.label1.ForeColor = System.Drawing.Color.White;
			this.label1.Location = new System.Drawing.Point(12, 15);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(120, 16);
			this.label1.TabIndex = 3;
			this.label1.Text = "E-Token Password";
			// 
			// txt_Password
			// 
			this.txt_Password.Location = new System.Drawing.Point(135, 12);
			this.txt_Password.Name = "txt_Password";
			this.txt_Password.PasswordChar = '*';
			this.txt_Password.Size = new System.Drawing.Size(160, 20);
			this.txt_Password.TabIndex = 0;
			// 
			// btn_Login
			// 
			this.btn_Login.BackColor = System.Drawing.Color.White;
			this.btn_Login.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Login.Location = new System.Drawing.Point(169, 45);
			this.btn_Login.Name = "btn_Login";
			this.btn_Login.Size = new System.Drawing.Size(60, 23);
			this.btn_Login.TabIndex = 1;
			this.btn_Login.Text = "&Login";
			this.btn_Login.UseVisualStyleBackColor = false;
			this.btn_Login.Click += new System.EventHandler(this.btn_Login_Click);
			// 
			// btn_Cancel
			// 
			this.btn_Cancel.BackColor = System.Drawing.Color.White;
			this.btn_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Cancel.Location = new System.Drawing.Point(235, 45);
			this.btn_Cancel.Name = "btn_Cancel";
			this.btn_Cancel.Size = new System.Drawing.Size(60, 23);
			this.btn_Cancel.TabIndex = 2;
			this.btn_Cancel.Text = "&Cancel";
			this.btn_Cancel.UseVisualStyleBackColor = false;
			this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
			// 
			// frm_TokenLogin
			// 
			this.AcceptButton = this.btn_Login;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.SteelBlue;
			this.ClientSize = new System.Drawing.Size(307, 80);
			this.Controls.Add(this.btn_Cancel);
			this.Controls.Add(this.btn_Login);
			this.Controls.Add(this.txt_Password);
			this.Controls.Add(this.label1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.KeyPreview = true;
			this.Name = "frm_TokenLogin";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "E-Token Login";
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frm_TokenLogin_KeyDown);
			this.Load += new System.EventHandler(this.frm_TokenLogin_Load);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		public frm_TokenLogin()
		{
			InitializeComponent();
		}

		private void frm_TokenLogin_Load(object sender, System.EventArgs e)
		{
			WebESecureLink.DrawFormBackGround(this, Color.SteelBlue, Color.Black, 90);
		}

		private void btn_Cancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		private void btn_Login_Click(object sender, System.EventArgs e)
		{
			// Only an empty or all-whitespace entry is refused; the password is trimmed here and
			// again when sent, so leading and trailing spaces are never part of it.
			if (txt_Password.Text.Trim().Length <= 0)
			{
				MessageBox.Show("Please enter Password to Login !", "Blank Password", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				txt_Password.Focus();
				return;
			}

			// Only a return of 1 from ET.Login counts as success; any other value is treated as a
			// wrong password.
			if (WebESecureLink.ET.Login(txt_Password.Text.Trim(), WebESecureLink.Slot_No) == 1)
			{
				// The box is cleared on both success and failure, so the typed password does not
				// stay in the form.
				txt_Password.Text = "";
				// IsLoggedIn is set only for a registered token; an unregistered one still closes
				// the form with IsLoggedIn left as it was.
				if (WebESecureLink.IsRegisteredToken())
				{
					WebESecureLink.IsLoggedIn = true;
				}
				else
				{
					MessageBox.Show("This E-Token is not registered !", "E-Token not registered !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
				this.Close();
			}
			else
			{
				MessageBox.Show("Please enter a valid password !", "Invalid Password", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				txt_Password.Text = "";
				txt_Password.Focus();
			}
		}

		/// <summary>
		/// KeyPreview lets Escape close the form from the password box, while Enter presses
		/// btn_Login as the AcceptButton.
		/// </summary>
		private void frm_TokenLogin_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				this.Close();
			}
		}
	}
}
