/*
 * Asks for the password that protects a profile backup. GetPassword(confirm) is called before
 * ShowDialog; with confirm set the password is asked twice. A password of at least 8 characters
 * (after trimming) is handed on, trimmed, in WebESecureLink.PasswordGiven; closing the dialog
 * any other way leaves PasswordGiven as the caller set it.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace WebESecureBar
{
	public class frm_Password : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;

		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label lbl_Confirm;
		private System.Windows.Forms.TextBox txt_Password;
		private System.Windows.Forms.TextBox txt_Confirm;
		private System.Windows.Forms.Button btn_OK;
		private System.Windows.Forms.Button btn_Cancel;

		private bool askConfirm = false;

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
			this.lbl_Confirm = new System.Windows.Forms.Label();
			this.txt_Password = new System.Windows.Forms.TextBox();
			this.txt_Confirm = new System.Windows.Forms.TextBox();
			this.btn_OK = new System.Windows.Forms.Button();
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
			this.label1.Size = new System.Drawing.Size(130, 16);
			this.label1.TabIndex = 4;
			this.label1.Text = "Password";
			// 
			// lbl_Confirm
			// 
			this.lbl_Confirm.BackColor = System.Drawing.Color.Transparent;
			this.lbl_Confirm.Font = new Font("Verdana", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((System.Byte)(0)));
			this.lbl_Confirm.ForeColor = System.Drawing.Color.White;
			this.lbl_Confirm.Location = new System.Drawing.Point(12, 43);
			this.lbl_Confirm.Name = "lbl_Confirm";
			this.lbl_Confirm.Size = new System.Drawing.Size(130, 16);
			this.lbl_Confirm.TabIndex = 5;
			this.lbl_Confirm.Text = "Confirm Password";
			this.lbl_Confirm.Visible = false;
			// 
			// txt_Password
			// 
			this.txt_Password.Location = new System.Drawing.Point(145, 12);
			this.txt_Password.Name = "txt_Password";
			this.txt_Password.PasswordChar = '*';
			this.txt_Password.Size = new System.Drawing.Size(160, 20);
			this.txt_Password.TabIndex = 0;
			// 
			// txt_Confirm
			// 
			this.txt_Confirm.Location = new System.Drawing.Point(145, 40);
			this.txt_Confirm.Name = "txt_Confirm";
			this.txt_Confirm.PasswordChar = '*';
			this.txt_Confirm.Size = new System.Drawing.Size(160, 20);
			this.txt_Confirm.TabIndex = 1;
			this.txt_Confirm.Visible = false;
			// 
			// btn_OK
			// 
			this.btn_OK.BackColor = System.Drawing.Color.White;
			this.btn_OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_OK.Location = new System.Drawing.Point(179, 72);
			this.btn_OK.Name = "btn_OK";
			this.btn_OK.Size = new System.Drawing.Size(60, 23);
			this.btn_OK.TabIndex = 2;
			this.btn_OK.Text = "&OK";
			this.btn_OK.UseVisualStyleBackColor = false;
			this.btn_OK.Click += new System.EventHandler(this.btn_OK_Click);
			// 
			// btn_Cancel
			// 
			this.btn_Cancel.BackColor = System.Drawing.Color.White;
			this.btn_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Cancel.Location = new System.Drawing.Point(245, 72);
			this.btn_Cancel.Name = "btn_Cancel";
			this.btn_Cancel.Size = new System.Drawing.Size(60, 23);
			this.btn_Cancel.TabIndex = 3;
			this.btn_Cancel.Text = "&Cancel";
			this.btn_Cancel.UseVisualStyleBackColor = false;
			this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
			// 
			// frm_Password
			// 
			this.AcceptButton = this.btn_OK;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.SteelBlue;
			this.ClientSize = new System.Drawing.Size(317, 107);
			this.Controls.Add(this.btn_Cancel);
			this.Controls.Add(this.btn_OK);
			this.Controls.Add(this.txt_Confirm);
			this.Controls.Add(this.txt_Password);
			this.Controls.Add(this.lbl_Confirm);
			this.Controls.Add(this.label1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.KeyPreview = true;
			this.Name = "frm_Password";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "BackUp Password (Min 8 characters)";
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frm_Password_KeyDown);
			this.Load += new System.EventHandler(this.frm_Password_Load);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		public frm_Password()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Sets whether the password is asked a second time for confirmation.
		/// </summary>
		public void GetPassword(bool confirm)
		{
			askConfirm = confirm;
			lbl_Confirm.Visible = confirm;
			txt_Confirm.Visible = confirm;
		}

		private void frm_Password_Load(object sender, System.EventArgs e)
		{
			WebESecureLink.DrawFormBackGround(this, Color.SteelBlue, Color.Black, 90);
		}

		private void btn_Cancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		private void btn_OK_Click(object sender, System.EventArgs e)
		{
			string password = txt_Password.Text.Trim();

			if (password.Length < 8)
			{
				MessageBox.Show("Minimum Password length should be 8 !", "Password too short", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				txt_Password.Focus();
				return;
			}

			if (askConfirm && txt_Confirm.Text.Trim() != password)
			{
				MessageBox.Show("Please Re-enter the Password same as above !", "Password Not Match !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				txt_Confirm.Focus();
				return;
			}

			WebESecureLink.PasswordGiven = password;
			this.Close();
		}

		private void frm_Password_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				this.Close();
			}
		}
	}
}
