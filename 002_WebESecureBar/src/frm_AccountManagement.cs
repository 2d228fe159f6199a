/*
 * Lists the login profiles kept in two stores and lets the user edit, delete, copy or move them.
 * One store is an encrypted local file named after WebESecureLink.TokenSerial; the other is a
 * single labelled object on the token. loadAccounts and loadAccountsEToken rebuild the two lists
 * and put each profile's WebESecureLink.loginElement in its item's Tag, and every action reads its
 * profile back from that Tag. Actions run only when WebESecureLink.IsTokenPresent is set, and edit
 * and delete first show the token login dialog if IsLoggedIn is not set. After a store changes,
 * the lists showing it are cleared and reloaded rather than patched.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using System.Xml;
using BandObjectLib;
using RegToken;

namespace WebESecureBar
{
	public class frm_AccountManagement : System.Windows.Forms.Form
	{
		#region " Objects"
		/// <summary>
		/// Created once and reused with Show and Hide, so each long action can show it without
		/// creating a new form.
		/// </summary>
		private WebESecureBar.frm_wait mdl_frm_wait=new frm_wait();
		/// <summary>
		/// A new edit form is created for each edit and assigned here.
		/// </summary>
		private WebESecureBar.frm_EditAccount mdl_frm_EditAccount;
		private WebESecureBar.frm_TokenLogin mdl_frm_TokenLogin;
		#endregion

		#region " Codes"
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.ListView lvw_Token;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ListView lvw_System;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.Button btn_Cancel;
		private System.Windows.Forms.Button btn_Edit;
		private System.Windows.Forms.Button btn_Delete;
		private System.Windows.Forms.Button btn_Copy;
		private System.Windows.Forms.Button btn_Move;
		private System.Windows.Forms.Label label2;

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if ( components != null )
					components.Dispose();
				mdl_frm_wait.Dispose();
			}
			base.Dispose( disposing );
		}
		#endregion

		#region " Controls"
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frm_AccountManagement));
			this.label1 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.lvw_Token = new System.Windows.Forms.ListView();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.lvw_System = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.btn_Cancel = new System.Windows.Forms.Button();
			this.btn_Edit = new System.Windows.Forms.Button();
			this.btn_Delete = new System.Windows.Forms.Button();
			this.btn_Copy = new System.Windows.Forms.Button();
			this.btn_Move = new System.Windows.Forms.Button();
			this.label2 = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.BackColor = System.Drawing.Color.Transparent;
			this.label1.Font = new System.Drawing.Font("Verdana", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label1.ForeColor = System.Drawing.Color.White;
			this.label1.Location = new System.Drawing.Point(157, 6);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(131, 13);
			this.label1.TabIndex = 36;
			this.label1.Text = "Profiles in E-Token";
			// 
			// label4
			// 
			this.label4.AutoSize = true;
			this.label4.BackColor = System.Drawing.Color.Transparent;
			this.label4.Font = new System.Drawing.Font("Verdana", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label4.ForeColor = System.Drawing.Color.White;
			this.label4.Location = new System.Drawing.Point(157, 159);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(168, 13);
			this.label4.TabIndex = 35;
			this.label4.Text = "Profiles in Local Machine";
			// 
			// lvw_Token
			// 
			this.lvw_Token.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.lvw_Token.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						this.columnHeader2});
			this.lvw_Token.FullRowSelect = true;
			this.lvw_Token.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
			this.lvw_Token.Location = new System.Drawing.Point(157, 27);
			this.lvw_Token.MultiSelect = false;
			this.lvw_Token.Name = "lvw_Token";
			this.lvw_Token.Size = new System.Drawing.Size(328, 120);
			this.lvw_Token.TabIndex = 0;
			this.lvw_Token.UseCompatibleStateImageBehavior = false;
			this.lvw_Token.View = System.Windows.Forms.View.Details;
			this.lvw_Token.Click += new System.EventHandler(this.lvw_Token_Click);
			// 
			// columnHeader2
			// 
			this.columnHeader2.Text = "Profiles in E-Token";
			this.columnHeader2.Width = 280;
			// 
			// lvw_System
			// 
			this.lvw_System.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.lvw_System.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						 this.columnHeader1});
			this.lvw_System.FullRowSelect = true;
			this.lvw_System.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
			this.lvw_System.Location = new System.Drawing.Point(157, 179);
			this.lvw_System.MultiSelect = false;
			this.lvw_System.Name = "lvw_System";
			this.lvw_System.Size = new System.Drawing.Size(328, 157);
			this.lvw_System.TabIndex = 1;
			this.lvw_System.UseCompatibleStateImageBehavior = false;
			this.lvw_System.View = System.Windows.Forms.View.Details;
			this.lvw_System.Click += new System.EventHandler(this.lvw_System_Click);
			// 
			// columnHeader1
			// 
			this.columnHeader1.Text = "Profiles in Computer";
			this.columnHeader1.Width = 280;
			// 
			// btn_Cancel
			// 
			this.btn_Cancel.BackColor = System.Drawing.Color.White;
			this.btn_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Cancel.Location = new System.Drawing.Point(425, 344);
			this.btn_Cancel.Name = "btn_Cancel";
			this.btn_Cancel.Size = new System.Drawing.Size(60, 23);
			this.btn_Cancel.TabIndex = 6;
			this.btn_Cancel.Text = "&Close";
			this.btn_Cancel.UseVisualStyleBackColor = false;
			this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
			// 
			// btn_Edit
			// 
			this.btn_Edit.BackColor = System.Drawing.Color.White;
			this.btn_Edit.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Edit.Location = new System.Drawing.Point(156, 344);
			this.btn_Edit.Name = "btn_Edit";
			this.btn_Edit.Size = new System.Drawing.Size(60, 23);
			this.btn_Edit.TabIndex = 2;
			this.btn_Edit.Text = "&Edit";
			this.btn_Edit.UseVisualStyleBackColor = false;
			this.btn_Edit.Click += new System.EventHandler(this.btn_Edit_Click);
			// 
			// btn_Delete
			// 
			this.btn_Delete.BackColor = System.Drawing.Color.White;
			this.btn_Delete.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Delete.Location = new System.Drawing.Point(223, 344);
			this.btn_Delete.Name = "btn_Delete";
			this.btn_Delete.Size = new System.Drawing.Size(60, 23);
			this.btn_Delete.TabIndex = 3;
			this.btn_Delete.Text = "&Delete";
			this.btn_Delete.UseVisualStyleBackColor = false;
			this.btn_Delete.Click += new System.EventHandler(this.btn_Delete_Click);
			// 
			// btn_Copy
			// 
			this.btn_Copy.BackColor = System.Drawing.Color.White;
			this.btn_Copy.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Copy.Location = new System.Drawing.Point(290, 344);
			this.btn_Copy.Name = "btn_Copy";
			this.btn_Copy.Size = new System.Drawing.Size(60, 23);
			this.btn_Copy.TabIndex = 4;
			this.btn_Copy.Text = "&Copy";
			this.btn_Copy.UseVisualStyleBackColor = false;
			this.btn_Copy.Click += new System.EventHandler(this.btn_Copy_Click);
			// 
			// btn_Move
			// 
			this.btn_Move.BackColor = System.Drawing.Color.White;
			this.btn_Move.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Move.Location = new System.Drawing.Point(357, 344);
			this.btn_Move.Name = "btn_Move";
			this.btn_Move.Size = new System.Drawing.Size(60, 23);
			this.btn_Move.TabIndex = 5;
			this.btn_Move.Text = "&Move";
			this.btn_Move.UseVisualStyleBackColor = false;
			this.btn_Move.Click += new System.EventHandler(this.btn_Move_Click);
			// 
			// label2
			// 
			this.label2.BackColor = System.Drawing.Color.Transparent;
			this.label2.Font = new System.Drawing.Font("Verdana", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label2.ForeColor = System.Drawing.Color.White;
			this.label2.Location = new System.Drawing.Point(2, 27);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(149, 164);
			this.label2.TabIndex = 42;
			this.label2.Text = resources.GetString("label2.Text");
			// 
			// frm_AccountManagement
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.SteelBlue;
			this.ClientSize = new System.Drawing.Size(494, 376);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.btn_Move);
			this.Controls.Add(this.btn_Copy);
			this.Controls.Add(this.btn_Delete);
			this.Controls.Add(this.btn_Edit);
			this.Controls.Add(this.btn_Cancel);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.lvw_Token);
			this.Controls.Add(this.lvw_System);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.Name = "frm_AccountManagement";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Account Management";
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frm_AccountManagement_KeyDown);
			this.Load += new System.EventHandler(this.frm_AccountManagement_Load);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		#region " Form Events"
		public frm_AccountManagement()
		{
			InitializeComponent();
		}

		/// <summary>
		/// The background is drawn first, then the local list and then the token list are filled.
		/// </summary>
		private void frm_AccountManagement_Load(object sender, System.EventArgs e)
		{
			WebESecureLink.DrawFormBackGround(this,Color.SteelBlue,System.Drawing.Color.Black,90);
			loadAccounts();
			loadAccountsEToken();
		}

		private void btn_Cancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		private void loadAccounts()
		{
			int i;
			
			lvw_System.Items.Clear();

			// The local store is the file webEsecurePath\Meta\Data\<TokenSerial>; if it does not
			// exist the local list stays empty.
			if(File.Exists(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial + ""))
			{
				XmlDocument xmlDoc=new XmlDocument();
				// EncRead decrypts the file using the token serial as the key. Its root element is
				// "Token" plus the serial, so serial 123 gives the XPath "Token123/Login".
				xmlDoc.LoadXml(RegToken.CODEC.EncRead(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial,WebESecureLink.TokenSerial));

				XmlNodeList loginnodes=xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login");

				for(i = 0; i<= loginnodes.Count-1;i++)
				{
					ListViewItem item1;
					WebESecureLink.loginElement le;
					// A Login node missing any of these children makes SelectSingleNode return
					// null, and reading InnerText then throws.
					le.accountName = loginnodes.Item(i).SelectSingleNode("Account").InnerText;

					le.password = loginnodes.Item(i).SelectSingleNode("Password").InnerText;
					le.siteUrl = loginnodes.Item(i).SelectSingleNode("Url").InnerText;
					le.domainName = loginnodes.Item(i).SelectSingleNode("Domain").InnerText;
					le.userName = loginnodes.Item(i).SelectSingleNode("UserName").InnerText;
					le.userNameField = loginnodes.Item(i).SelectSingleNode("UserNameField").InnerText;
					le.passwordField = loginnodes.Item(i).SelectSingleNode("PasswordField").InnerText;
					le.submitField = loginnodes.Item(i).SelectSingleNode("SubmitField").InnerText;
					le.IsInToken = false;
					le.Serial = loginnodes.Item(i).SelectSingleNode("Serial").InnerText;

					item1 = lvw_System.Items.Add(loginnodes.Item(i).SelectSingleNode("Account").InnerText);
					item1.Tag=le;
				}
			}
		}

		private void loadAccountsEToken()
		{
			XmlDocument xmlDoc=new XmlDocument();
			int i;
			bool keyFound = false;
			string keyLabel,keyValue;
			
			lvw_Token.Items.Clear();

			keyValue = "<Token" + WebESecureLink.TokenSerial + "></Token" + WebESecureLink.TokenSerial + ">";
			// Scans the token's public objects by index, and the first object whose label equals
			// this string holds the profile list. If none matches, the token list stays empty.
			int count = WebESecureLink.ET.GetPublicObjectCount();

			for(i = 0; i<=count-1;i++)
			{
				keyLabel = WebESecureLink.ET.Get_KeyLabelByIndex(i, false);

				if(keyLabel == "ERUCES-e-BEW")
				{
					keyValue =  WebESecureLink.ET.Get_KeyValueByIndex(i, false);
					keyFound = true;
					break;
				}
			}

			if(keyFound)
			{
				// The token object's value is decrypted with DecryptString rather than EncRead,
				// again keyed by the token serial.
				xmlDoc.LoadXml(RegToken.CODEC.DecryptString(keyValue, WebESecureLink.TokenSerial));

				XmlNodeList loginnodes=xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login");

				for(i=0;i<=loginnodes.Count-1;i++)
				{
					ListViewItem item1;
					WebESecureLink.loginElement le;
					
					le.accountName = loginnodes.Item(i).SelectSingleNode("Account").InnerText;

					le.password = loginnodes.Item(i).SelectSingleNode("Password").InnerText;
					le.siteUrl = loginnodes.Item(i).SelectSingleNode("Url").InnerText;
					le.domainName = loginnodes.Item(i).SelectSingleNode("Domain").InnerText;
					le.userName = loginnodes.Item(i).SelectSingleNode("UserName").InnerText;
					le.userNameField = loginnodes.Item(i).SelectSingleNode("UserNameField").InnerText;
					le.passwordField = loginnodes.Item(i).SelectSingleNode("PasswordField").InnerText;
					le.submitField = loginnodes.Item(i).SelectSingleNode("SubmitField").InnerText;
					le.IsInToken = true;
					le.Serial = loginnodes.Item(i).SelectSingleNode("Serial").InnerText;

					item1 = lvw_Token.Items.Add(loginnodes.Item(i).SelectSingleNode("Account").InnerText);
					item1.Tag=le;

				}
			}

		}

		private void btn_Edit_Click(object sender, System.EventArgs e)
		{
			doEdit();
		}

		private void doEdit()
		{
			// Blank defaults make le definitely assigned. If neither list has a selection, this
			// blank profile is what reaches the edit form.
			WebESecureLink.loginElement le;
			le.accountName = "";
			le.domainName = "";
			le.IsInToken = true;
			le.password = "";
			le.passwordField = "";
			le.Serial = "";
			le.siteUrl = "";
			le.submitField = "";
			le.userName = "";
			le.userNameField = "";

			if(WebESecureLink.IsTokenPresent)
			{
				// The local list is checked first. The list click handlers clear the other list's
				// selection, so normally only one list has a selection.
				if(lvw_System.SelectedItems.Count>0)
				{
					ListViewItem item1 = lvw_System.SelectedItems[0];
					le = (WebESecureLink.loginElement) item1.Tag;
				}
				else if(lvw_Token.SelectedItems.Count>0)
				{
					ListViewItem item1 = lvw_Token.SelectedItems[0];
					le = (WebESecureLink.loginElement) item1.Tag;
				}

				// Editing goes ahead only once the token is logged in.
				if(WebESecureLink.IsLoggedIn)
				{
					mdl_frm_EditAccount=new frm_EditAccount();
					mdl_frm_EditAccount.GetData(le);
					mdl_frm_EditAccount.ShowDialog();
					mdl_frm_EditAccount.Dispose();
					// Both lists are reloaded because the edit form may have changed either store.
					loadAccounts();
					loadAccountsEToken();
				}
				else
				{
					mdl_frm_TokenLogin=new frm_TokenLogin();
					mdl_frm_TokenLogin.ShowDialog();
					mdl_frm_TokenLogin.Dispose();
					// Checked again because the login dialog can close without a login, in which
					// case nothing is edited.
					if(WebESecureLink.IsLoggedIn)
					{
						mdl_frm_EditAccount=new frm_EditAccount();
						mdl_frm_EditAccount.GetData(le);
						mdl_frm_EditAccount.ShowDialog();
						mdl_frm_EditAccount.Dispose();
						loadAccounts();
						loadAccountsEToken();
					}
				}
			}
		}

		private void btn_Delete_Click(object sender, System.EventArgs e)
		{
			// The button stays disabled while the work runs, so it can't be clicked again while
			// Application.DoEvents pumps messages.
			btn_Delete.Enabled = false;
			doDelete();
			btn_Delete.Enabled = true;
		}

		private void doDelete()
		{
			WebESecureLink.loginElement le;
			le.accountName = "";
			le.domainName = "";
			le.IsInToken = true;
			le.password = "";
			le.passwordField = "";
			le.Serial = "";
			le.siteUrl = "";
			le.submitField = "";
			le.userName = "";
			le.userNameField = "";

			if(WebESecureLink.IsTokenPresent)
			{
				if(lvw_System.SelectedItems.Count>0)
				{
					ListViewItem item1 = lvw_System.SelectedItems[0];
					le = (WebESecureLink.loginElement) item1.Tag;
					// IsInToken is set from the list the profile came from, and deleteAccount uses
					// it to pick which store to change.
					le.IsInToken = false;
				}
				else if(lvw_Token.SelectedItems.Count>0)
				{
					ListViewItem item1 = lvw_Token.SelectedItems[0];
					le = (WebESecureLink.loginElement) item1.Tag;
					le.IsInToken = true;
				}

				// Only Yes proceeds; No and Cancel both leave the stores untouched.
				if(MessageBox.Show("Do you want to delete the Profile '" + le.accountName + "' ?","Please confirm",MessageBoxButtons.YesNoCancel,MessageBoxIcon.Question)==DialogResult.Yes)
				{
					if(WebESecureLink.IsLoggedIn)
					{
						// The work runs on the UI thread, so DoEvents between steps lets the wait
						// form paint.
						mdl_frm_wait.Show();Application.DoEvents();
						deleteAccount(ref le);Application.DoEvents();
						loadAccounts();Application.DoEvents();
						loadAccountsEToken();Application.DoEvents();
						mdl_frm_wait.Hide();
					}
					else
					{
						mdl_frm_TokenLogin=new frm_TokenLogin();
						mdl_frm_TokenLogin.ShowDialog();
						mdl_frm_TokenLogin.Dispose();
						if(WebESecureLink.IsLoggedIn)
						{
							mdl_frm_wait.Show();Application.DoEvents();
							deleteAccount(ref le);Application.DoEvents();
							loadAccounts();Application.DoEvents();
							loadAccountsEToken();Application.DoEvents();
							mdl_frm_wait.Hide();
						}
					}
				}
			}
		}

		/// <summary>
		/// Removes the Login node whose Serial matches le.Serial from one store and writes that
		/// store back. If no node matches, the store is rewritten unchanged.
		/// </summary>
		private void deleteAccount(ref WebESecureLink.loginElement le)
		{
			int i;
			if(!le.IsInToken)
			{
				if(File.Exists(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial + ""))
				{
					XmlDocument xmlDoc=new XmlDocument();
					xmlDoc.LoadXml(RegToken.CODEC.EncRead(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial,WebESecureLink.TokenSerial));

					XmlNodeList loginnodes=xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login");
					// rootnodes[0] is the root element, the parent of every Login node, so
					// RemoveChild on it detaches the match.
					XmlNodeList rootnodes = xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial);

					for(i = 0; i<= loginnodes.Count-1;i++)
					{
						if(le.Serial == loginnodes.Item(i).SelectSingleNode("Serial").InnerText)
						{
							rootnodes[0].RemoveChild(loginnodes[i]);
							break;
						}
					}

					// The whole edited document is encrypted again and written back over the same
					// file.
					RegToken.CODEC.EncWrite(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial,xmlDoc.OuterXml, WebESecureLink.TokenSerial);
				}
			}
			else
			{
				XmlDocument xmlDoc=new XmlDocument();
				XmlNodeList loginnodes;

				XmlNodeList rootnodes;

				// Finds the profile object by its label and keeps WebESecureLink.TokenAccountIndex
				// at it.
				WebESecureLink.GetMaxRowNoInToken(ref xmlDoc, ref WebESecureLink.TokenAccountIndex);

				loginnodes=xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login");
				rootnodes = xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial);

				for(i=0;i<=loginnodes.Count-1;i++)
				{
					if(le.Serial == loginnodes.Item(i).SelectSingleNode("Serial").InnerText)
					{
						rootnodes[0].RemoveChild(loginnodes[i]);
						break;
					}
				}

				// The token holds the whole profile list as one object, so it is deleted and then
				// created again under the same label with the re-encrypted XML.
				WebESecureLink.ET.DeleteObjectByIndex(WebESecureLink.TokenAccountIndex, false);
				WebESecureLink.ET.CreateKey(false,"ERUCES-e-BEW",RegToken.CODEC.EncryptString(xmlDoc.OuterXml,WebESecureLink.TokenSerial));
			}
		}

		private void btn_Copy_Click(object sender, System.EventArgs e)
		{
			btn_Copy.Enabled = false;
			doCopy();
			btn_Copy.Enabled = true;
		}

		private void doCopy()
		{
			WebESecureLink.loginElement le;
			le.accountName = "";
			le.domainName = "";
			le.IsInToken = true;
			le.password = "";
			le.passwordField = "";
			le.Serial = "";
			le.siteUrl = "";
			le.submitField = "";
			le.userName = "";
			le.userNameField = "";

			if(WebESecureLink.IsTokenPresent)
			{
				if(lvw_System.SelectedItems.Count>0)
				{
					ListViewItem item1 = lvw_System.SelectedItems[0];

					// Duplicates are found by trimmed display name, and the user is asked only for
					// the first match. No cancels the copy and Yes continues.
					foreach(ListViewItem listItem in lvw_Token.Items)
					{
						if(listItem.Text.Trim() == item1.Text.Trim())
						{
							if(MessageBox.Show("Profile '" + item1.Text.Trim() + "' already exist in E-Token. Do you want to create another?","Duplicate Entry",MessageBoxButtons.YesNo,MessageBoxIcon.Question)==DialogResult.No)
							{
								return;
							}
							break;
						}
					}

					mdl_frm_wait.Show();
					Application.DoEvents();
					le = (WebESecureLink.loginElement) item1.Tag;
					Application.DoEvents();
					// GetTokenInfo is called on Slot_No before the profile is saved to the token.
					WebESecureLink.ET.GetTokenInfo(WebESecureLink.Slot_No);
					Application.DoEvents();
					WebESecureLink.saveLoginAccountToToken(le);
					Application.DoEvents();
					// Only the token list is reloaded because a copy leaves the local file
					// unchanged.
					loadAccountsEToken();
					Application.DoEvents();
					mdl_frm_wait.Hide();

				}
			}
		}

		private void btn_Move_Click(object sender, System.EventArgs e)
		{
			btn_Move.Enabled = false;
			doMove();
			btn_Move.Enabled = true;
		}

		private void doMove()
		{
			WebESecureLink.loginElement le;
			le.accountName = "";
			le.domainName = "";
			le.IsInToken = true;
			le.password = "";
			le.passwordField = "";
			le.Serial = "";
			le.siteUrl = "";
			le.submitField = "";
			le.userName = "";
			le.userNameField = "";

			if(WebESecureLink.IsTokenPresent)
			{
				if(lvw_System.SelectedItems.Count>0)
				{
					ListViewItem item1 = lvw_System.SelectedItems[0];
					// Same duplicate check as doCopy, by trimmed display name.
					foreach(ListViewItem listItem in lvw_Token.Items)
					{
						if(listItem.Text.Trim() == item1.Text.Trim())
						{
							if(MessageBox.Show("Profile '" + item1.Text.Trim() + "' already exist in E-Token. Do you want to create another?","Duplicate Entry",MessageBoxButtons.YesNo,MessageBoxIcon.Question)==DialogResult.No)
							{
								return;
							}
							break;
						}
					}

					mdl_frm_wait.Show();
					Application.DoEvents();
					WebESecureLink.ET.GetTokenInfo(WebESecureLink.Slot_No);
					le = (WebESecureLink.loginElement) item1.Tag;
					// The profile is written to the token before it is removed from the local
					// file, so the removal always follows the save.
					WebESecureLink.saveLoginAccountToToken(le);

					int i;

					// The local copy is found by Serial; if the file no longer exists, the removal
					// step is skipped.
					if(File.Exists(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial + ""))
					{
						XmlDocument xmlDoc=new XmlDocument();
						xmlDoc.LoadXml(RegToken.CODEC.EncRead(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial,WebESecureLink.TokenSerial));

						XmlNodeList loginnodes=xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login");
						XmlNodeList rootnodes = xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial);

						for(i = 0; i<= loginnodes.Count-1;i++)
						{
							if(le.Serial == loginnodes.Item(i).SelectSingleNode("Serial").InnerText)
							{
								rootnodes[0].RemoveChild(loginnodes[i]);
								break;
							}
						}

						RegToken.CODEC.EncWrite(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial,xmlDoc.OuterXml, WebESecureLink.TokenSerial);
					}

					loadAccountsEToken();
					// Both lists are reloaded because a move changes both stores.
					loadAccounts();
					Application.DoEvents();
					mdl_frm_wait.Hide();
				}
			}
		}

		private void frm_AccountManagement_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// Escape closes the form, the same as the Close button.
			if(e.KeyCode == Keys.Escape)
			{
				this.Close();
			}
		}

		private void lvw_Token_Click(object sender, System.EventArgs e)
		{
			// Selecting a token profile clears the local selection and hides Copy and Move, which
			// only send local profiles to the token.
			lvw_System.SelectedItems.Clear();
			btn_Copy.Visible=false;
			btn_Move.Visible=false;
		}

		private void lvw_System_Click(object sender, System.EventArgs e)
		{
			// Selecting a local profile clears the token selection so the action methods, which
			// check the local list first, act on this item.
			lvw_Token.SelectedItems.Clear();
			btn_Copy.Visible=true;
			btn_Move.Visible=true;
		}
		#endregion

	}
}
