/*
 * Shows the toolbar settings of the current e-Token and saves them in
 * webEsecurePath\Config\<TokenSerial>.dll, the XML file Toolbar.loadSettingsData reads back
 * (ToolSettings/SiteLockToken, AskPassword, DefaultProfiles, GroupProfiles). The boxes show the
 * WebESecureLink.Settings* values, and each is written in the form loadSettingsData reads it:
 * AskPassword and DefaultProfiles hold the opposite of SettingsAskOnEveryLogin and
 * SettingsDefaultProfileOnToken.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml;

namespace WebESecureBar
{
	public class frm_Settings : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;

		private System.Windows.Forms.CheckBox chk_SiteLock;
		private System.Windows.Forms.CheckBox chk_AskEveryLogin;
		private System.Windows.Forms.CheckBox chk_DefaultOnToken;
		private System.Windows.Forms.CheckBox chk_GroupProfiles;
		private System.Windows.Forms.Button btn_Save;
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
			this.chk_SiteLock = new System.Windows.Forms.CheckBox();
			this.chk_AskEveryLogin = new System.Windows.Forms.CheckBox();
			this.chk_DefaultOnToken = new System.Windows.Forms.CheckBox();
			this.chk_GroupProfiles = new System.Windows.Forms.CheckBox();
			this.btn_Save = new System.Windows.Forms.Button();
			this.btn_Cancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// chk_SiteLock
			// 
			this.chk_SiteLock.BackColor = System.Drawing.Color.Transparent;
			this.chk_SiteLock.ForeColor = System.Drawing.Color.White;
			this.chk_SiteLock.Location = new System.Drawing.Point(15, 12);
			this.chk_SiteLock.Name = "chk_SiteLock";
			this.chk_SiteLock.Size = new System.Drawing.Size(330, 20);
			this.chk_SiteLock.TabIndex = 0;
			this.chk_SiteLock.Text = "Ask E-Token login to open sites restricted by this E-Token";
			this.chk_SiteLock.UseVisualStyleBackColor = false;
			// 
			// chk_AskEveryLogin
			// 
			this.chk_AskEveryLogin.BackColor = System.Drawing.Color.Transparent;
			this.chk_AskEveryLogin.ForeColor = System.Drawing.Color.White;
			this.chk_AskEveryLogin.Location = new System.Drawing.Point(15, 38);
			this.chk_AskEveryLogin.Name = "chk_AskEveryLogin";
			this.chk_AskEveryLogin.Size = new System.Drawing.Size(330, 20);
			this.chk_AskEveryLogin.TabIndex = 1;
			this.chk_AskEveryLogin.Text = "Ask E-Token password on every login";
			this.chk_AskEveryLogin.UseVisualStyleBackColor = false;
			// 
			// chk_DefaultOnToken
			// 
			this.chk_DefaultOnToken.BackColor = System.Drawing.Color.Transparent;
			this.chk_DefaultOnToken.ForeColor = System.Drawing.Color.White;
			this.chk_DefaultOnToken.Location = new System.Drawing.Point(15, 64);
			this.chk_DefaultOnToken.Name = "chk_DefaultOnToken";
			this.chk_DefaultOnToken.Size = new System.Drawing.Size(330, 20);
			this.chk_DefaultOnToken.TabIndex = 2;
			this.chk_DefaultOnToken.Text = "Save new Profiles in E-Token by default";
			this.chk_DefaultOnToken.UseVisualStyleBackColor = false;
			// 
			// chk_GroupProfiles
			// 
			this.chk_GroupProfiles.BackColor = System.Drawing.Color.Transparent;
			this.chk_GroupProfiles.ForeColor = System.Drawing.Color.White;
			this.chk_GroupProfiles.Location = new System.Drawing.Point(15, 90);
			this.chk_GroupProfiles.Name = "chk_GroupProfiles";
			this.chk_GroupProfiles.Size = new System.Drawing.Size(330, 20);
			this.chk_GroupProfiles.TabIndex = 3;
			this.chk_GroupProfiles.Text = "Group Profiles by domain";
			this.chk_GroupProfiles.UseVisualStyleBackColor = false;
			// 
			// btn_Save
			// 
			this.btn_Save.BackColor = System.Drawing.Color.White;
			this.btn_Save.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Save.Location = new System.Drawing.Point(219, 122);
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
			this.btn_Cancel.Location = new System.Drawing.Point(285, 122);
			this.btn_Cancel.Name = "btn_Cancel";
			this.btn_Cancel.Size = new System.Drawing.Size(60, 23);
			this.btn_Cancel.TabIndex = 5;
			this.btn_Cancel.Text = "&Cancel";
			this.btn_Cancel.UseVisualStyleBackColor = false;
			this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
			// 
			// frm_Settings
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.SteelBlue;
			this.ClientSize = new System.Drawing.Size(357, 157);
			this.Controls.Add(this.btn_Cancel);
			this.Controls.Add(this.btn_Save);
			this.Controls.Add(this.chk_GroupProfiles);
			this.Controls.Add(this.chk_DefaultOnToken);
			this.Controls.Add(this.chk_AskEveryLogin);
			this.Controls.Add(this.chk_SiteLock);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.KeyPreview = true;
			this.Name = "frm_Settings";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Settings";
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frm_Settings_KeyDown);
			this.Load += new System.EventHandler(this.frm_Settings_Load);
			this.ResumeLayout(false);
		}

		public frm_Settings()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Runs on each Load and only reads the WebESecureLink.Settings* values into the boxes;
		/// btn_Save_Click writes just the file and never sets these values.
		/// </summary>
		private void frm_Settings_Load(object sender, System.EventArgs e)
		{
			WebESecureLink.DrawFormBackGround(this, Color.SteelBlue, Color.Black, 90);
			chk_SiteLock.Checked = WebESecureLink.SettingsSiteLockTokenAndPassword;
			chk_AskEveryLogin.Checked = WebESecureLink.SettingsAskOnEveryLogin;
			chk_DefaultOnToken.Checked = WebESecureLink.SettingsDefaultProfileOnToken;
			chk_GroupProfiles.Checked = WebESecureLink.SettingsGroupProfiles;
		}

		private void btn_Cancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		/// <summary>
		/// Builds the document anew from the four boxes, so the saved file always holds just these
		/// four elements under ToolSettings, whatever it held before.
		/// </summary>
		private void btn_Save_Click(object sender, System.EventArgs e)
		{
			XmlDocument xmlDoc = new XmlDocument();
			XmlElement root = xmlDoc.CreateElement("ToolSettings");
			xmlDoc.AppendChild(root);
			root.AppendChild(xmlDoc.CreateElement("SiteLockToken")).InnerText = chk_SiteLock.Checked ? "true" : "false";
			root.AppendChild(xmlDoc.CreateElement("AskPassword")).InnerText = chk_AskEveryLogin.Checked ? "false" : "true";
			root.AppendChild(xmlDoc.CreateElement("DefaultProfiles")).InnerText = chk_DefaultOnToken.Checked ? "false" : "true";
			root.AppendChild(xmlDoc.CreateElement("GroupProfiles")).InnerText = chk_GroupProfiles.Checked ? "true" : "false";

			// CreateDirectory does nothing when Config exists and also makes any missing parent
			// folders, so the Save below does not fail on a missing folder.
			Directory.CreateDirectory(WebESecureLink.webEsecurePath + "\\Config");
			// If Save throws, the Close below is not reached and the form stays open.
			xmlDoc.Save(WebESecureLink.webEsecurePath + "\\Config\\" + WebESecureLink.TokenSerial + ".dll");
			// Save and Cancel both only call Close, so a caller using ShowDialog gets
			// DialogResult.Cancel either way.
			this.Close();
		}

		/// <summary>
		/// KeyPreview is set, so Escape reaches this handler while a checkbox or button has focus;
		/// it closes without saving, like Cancel.
		/// </summary>
		private void frm_Settings_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				this.Close();
			}
		}
	}
}
