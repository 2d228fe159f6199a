/*
 * Shows the saved login profiles that match the current page's domain in two lists, one read from
 * an encrypted file on the computer and one from an encrypted object on the token, and signs in
 * with the one the user picks. The caller must run getURL after constructing the form and before
 * showing it, because that call supplies the browser and URL, fills both lists and then collapses
 * whichever list is empty. Picking a profile by double-click or with the Login button needs a
 * present token and a logged-in session, and asks for the token login when needed. doLogin then
 * fills in and submits the page's form and closes the dialog.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Xml;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Runtime.InteropServices;

using SHDocVw;
using mshtml;

namespace WebESecureBar
{
	public class frm_LoginSelector : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.ListView lvw_System;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ListView lvw_Token;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.Button btn_Cancel;
		private System.Windows.Forms.Button btn_Save;
		private System.Windows.Forms.Label lbl_System;
		private System.Windows.Forms.Label lbl_token;

		/// <summary>
		/// A new one is created for each login prompt and shown modally; WebESecureLink.IsLoggedIn
		/// is checked again after it closes.
		/// </summary>
		private frm_TokenLogin mdl_frm_TokenLogin;

		/// <summary>
		/// Browser whose current document doLogin fills in; only getURL sets it.
		/// </summary>
		private SHDocVw.WebBrowserClass Explorer;

		/// <summary>
		/// Page address whose domain decides which profiles are listed.
		/// </summary>
		private string siteURL="";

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
			this.lvw_System = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.lvw_Token = new System.Windows.Forms.ListView();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.btn_Cancel = new System.Windows.Forms.Button();
			this.btn_Save = new System.Windows.Forms.Button();
			this.lbl_System = new System.Windows.Forms.Label();
			this.lbl_token = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// lvw_System
			// 
			this.lvw_System.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.lvw_System.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						 this.columnHeader1});
			this.lvw_System.FullRowSelect = true;
			this.lvw_System.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
			this.lvw_System.Location = new System.Drawing.Point(10, 136);
			this.lvw_System.MultiSelect = false;
			this.lvw_System.Name = "lvw_System";
			this.lvw_System.Size = new System.Drawing.Size(310, 84);
			this.lvw_System.TabIndex = 1;
			this.lvw_System.UseCompatibleStateImageBehavior = false;
			this.lvw_System.View = System.Windows.Forms.View.Details;
			this.lvw_System.DoubleClick += new System.EventHandler(this.lvw_System_DoubleClick);
			this.lvw_System.Enter += new System.EventHandler(this.lvw_System_Enter);
			// 
			// columnHeader1
			// 
			this.columnHeader1.Text = "Profiles in Computer";
			this.columnHeader1.Width = 280;
			// 
			// lvw_Token
			// 
			this.lvw_Token.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.lvw_Token.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						this.columnHeader2});
			this.lvw_Token.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
			this.lvw_Token.Location = new System.Drawing.Point(10, 26);
			this.lvw_Token.Name = "lvw_Token";
			this.lvw_Token.Size = new System.Drawing.Size(310, 84);
			this.lvw_Token.TabIndex = 0;
			this.lvw_Token.UseCompatibleStateImageBehavior = false;
			this.lvw_Token.View = System.Windows.Forms.View.Details;
			this.lvw_Token.DoubleClick += new System.EventHandler(this.lvw_Token_DoubleClick);
			this.lvw_Token.Enter += new System.EventHandler(this.lvw_Token_Enter);
			// 
			// columnHeader2
			// 
			this.columnHeader2.Text = "Profiles in E-Token";
			this.columnHeader2.Width = 280;
			// 
			// btn_Cancel
			// 
			this.btn_Cancel.BackColor = System.Drawing.Color.White;
			this.btn_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Cancel.Location = new System.Drawing.Point(260, 230);
			this.btn_Cancel.Name = "btn_Cancel";
			this.btn_Cancel.Size = new System.Drawing.Size(60, 23);
			this.btn_Cancel.TabIndex = 3;
			this.btn_Cancel.Text = "&Close";
			this.btn_Cancel.UseVisualStyleBackColor = false;
			this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
			// 
			// btn_Save
			// 
			this.btn_Save.BackColor = System.Drawing.Color.White;
			this.btn_Save.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.btn_Save.Location = new System.Drawing.Point(184, 230);
			this.btn_Save.Name = "btn_Save";
			this.btn_Save.Size = new System.Drawing.Size(60, 23);
			this.btn_Save.TabIndex = 2;
			this.btn_Save.Text = "&Login";
			this.btn_Save.UseVisualStyleBackColor = false;
			this.btn_Save.Click += new System.EventHandler(this.btn_Save_Click);
			// 
			// lbl_System
			// 
			this.lbl_System.AutoSize = true;
			this.lbl_System.BackColor = System.Drawing.Color.Transparent;
			this.lbl_System.Font = new System.Drawing.Font("Verdana", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lbl_System.ForeColor = System.Drawing.Color.White;
			this.lbl_System.Location = new System.Drawing.Point(8, 115);
			this.lbl_System.Name = "lbl_System";
			this.lbl_System.Size = new System.Drawing.Size(140, 13);
			this.lbl_System.TabIndex = 31;
			this.lbl_System.Text = "Profiles in Computer";
			// 
			// lbl_token
			// 
			this.lbl_token.AutoSize = true;
			this.lbl_token.BackColor = System.Drawing.Color.Transparent;
			this.lbl_token.Font = new System.Drawing.Font("Verdana", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.lbl_token.ForeColor = System.Drawing.Color.White;
			this.lbl_token.Location = new System.Drawing.Point(8, 3);
			this.lbl_token.Name = "lbl_token";
			this.lbl_token.Size = new System.Drawing.Size(131, 13);
			this.lbl_token.TabIndex = 32;
			this.lbl_token.Text = "Profiles in E-Token";
			// 
			// frm_LoginSelector
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.SteelBlue;
			this.ClientSize = new System.Drawing.Size(332, 261);
			this.Controls.Add(this.lbl_token);
			this.Controls.Add(this.lbl_System);
			this.Controls.Add(this.btn_Cancel);
			this.Controls.Add(this.btn_Save);
			this.Controls.Add(this.lvw_Token);
			this.Controls.Add(this.lvw_System);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.MaximizeBox = false;
			this.Name = "frm_LoginSelector";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Local Machine Login Selector";
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frm_LoginSelector_KeyDown);
			this.Load += new System.EventHandler(this.frm_LoginSelector_Load);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		public frm_LoginSelector()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Order matters: relocateControls reads the item counts of both lists, so both must be
		/// filled before it runs.
		/// </summary>
		public void getURL(string strURL,ref SHDocVw.WebBrowserClass Explorer1)
		{
			Explorer = Explorer1;
			siteURL = strURL;

			loadAccounts();
			loadAccountsEToken();
			relocateControls();
		}
		#region COM Interop
		/// <summary>
		/// Standard COM result codes, used as the return type of the PreserveSig methods below so
		/// that failures come back as values instead of exceptions.
		/// </summary>
		public enum HRESULT : int
		{
			S_OK = 0,
			S_FALSE = 1,
			E_NOTIMPL = unchecked((int)0x80004001),
			E_INVALIDARG = unchecked((int)0x80070057),
			E_NOINTERFACE = unchecked((int)0x80004002),
			E_FAIL = unchecked((int)0x80004005),
			E_UNEXPECTED = unchecked((int)0x8000FFFF),
		}

		[ComImport, ComVisible(true), InterfaceType(ComInterfaceType.InterfaceIsIUnknown),
		 Guid("0000010c-0000-0000-C000-000000000046")]
		public interface IPersist
		{
			void GetClassID(ref Guid pClassID);
		}

		/// <summary>
		/// COM stream persistence interface; GetClassID is declared again because a .NET interop
		/// interface does not carry the base interface's methods into its own vtable layout.
		/// </summary>
		[ComImport, ComVisible(true), InterfaceType(ComInterfaceType.InterfaceIsIUnknown),
		 Guid("7FD52380-4E07-101B-AE2D-08002B2EC713")]
		public interface IPersistStreamInit : IPersist
		{
			void GetClassID(ref Guid pClassID);
			[PreserveSig]
			int IsDirty();
			[PreserveSig]
			HRESULT Load(UCOMIStream pstm);
			[PreserveSig]
			HRESULT Save(UCOMIStream pstm, [MarshalAs(UnmanagedType.Bool)] bool fClearDirty);
			[PreserveSig]
			HRESULT GetSizeMax([In, Out, MarshalAs(UnmanagedType.U8)] ref long pcbSize);
			[PreserveSig]
			HRESULT InitNew();
		}
		#endregion

		#region Load Profiles
		/// <summary>
		/// Reads the computer's profile store, a file named by the token serial under Meta\Data in
		/// the program folder, and decrypts it with the serial as the key. The XML root is expected
		/// to be named Token followed by the serial. Only Login entries whose Domain equals the
		/// domain of siteURL are listed, and if the file is missing the list stays empty.
		/// </summary>
		private void loadAccounts()
		{
			int intIndex;

			lvw_System.Items.Clear();

			if (File.Exists(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" +
				WebESecureLink.TokenSerial + ""))
			{
				XmlDocument xmld = new XmlDocument();
				xmld.LoadXml(RegToken.CODEC.EncRead
					(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial ,WebESecureLink.TokenSerial));

				XmlNodeList xmldlist = xmld.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login");

				for (intIndex = 0; intIndex <= xmldlist.Count - 1; intIndex++)
				{
					// If a Login node lacks any of the child elements read below, SelectSingleNode
					// returns null and the InnerText access throws.
					if (WebESecureLink.getDomainFromURL(siteURL) ==
						xmldlist.Item(intIndex).SelectSingleNode("Domain").InnerText)
					{
						// loginElement is a struct declared without new, so every field must be
						// assigned before it is stored; IsInToken false marks a computer profile.
						WebESecureLink.loginElement le;
						le.accountName = xmldlist.Item(intIndex).SelectSingleNode("Account").InnerText;
						le.password = xmldlist.Item(intIndex).SelectSingleNode("Password").InnerText;
						le.siteUrl = xmldlist.Item(intIndex).SelectSingleNode("Url").InnerText;								
						le.domainName = xmldlist.Item(intIndex).SelectSingleNode("Domain").InnerText;								
						le.userName = xmldlist.Item(intIndex).SelectSingleNode("UserName").InnerText;								
						le.userNameField = xmldlist.Item(intIndex).SelectSingleNode("UserNameField").InnerText;
						le.passwordField = xmldlist.Item(intIndex).SelectSingleNode("PasswordField").InnerText;
						le.submitField = xmldlist.Item(intIndex).SelectSingleNode("SubmitField").InnerText;
						le.IsInToken = false;
						le.Serial = xmldlist.Item(intIndex).SelectSingleNode("Serial").InnerText;						
						
						ListViewItem item = lvw_System.Items.Add(
							xmldlist.Item(intIndex).SelectSingleNode("Account").InnerText);
						// The whole profile travels in Tag, and the login handlers cast it back.
						item.Tag = le;
					}
				}
			}
		}

		/// <summary>
		/// Filters like loadAccounts, but the encrypted XML comes from a public object on the token
		/// whose label matches the fixed label below, and the search stops at the first match. If
		/// no object carries that label, the list stays empty.
		/// </summary>
		private void loadAccountsEToken()
		{
			lvw_Token.Items.Clear();

			System.Xml.XmlDocument xmld=new XmlDocument();

			int i,c;
			bool bFoundIt=false;
			string strkey,strvalue;

			XmlNodeList xmldlist;

			strvalue = "<Token" + WebESecureLink.TokenSerial + "></Token" + WebESecureLink.TokenSerial + ">";

			// Public objects are indexed from 0 to count minus 1, so a count of 0 skips the loop.
			c=WebESecureLink.ET.GetPublicObjectCount();

			for (i = 0;i<=c-1;i++)
			{
				strkey=WebESecureLink.ET.Get_KeyLabelByIndex(i,false);
				if (strkey=="ERUCES-e-BEW")
				{
					strvalue=WebESecureLink.ET.Get_KeyValueByIndex(i,false);
					bFoundIt=true;
					break;
				}
			}

			if (bFoundIt)
			{
				// Decrypted with the token serial as the key, as the computer file is.
				xmld.LoadXml(RegToken.CODEC.DecryptString(strvalue,WebESecureLink.TokenSerial));

				xmldlist = xmld.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login");

				for(i = 0; i<=xmldlist.Count-1;i++ )
				{
					if (WebESecureLink.getDomainFromURL(siteURL) ==
						xmldlist.Item(i).SelectSingleNode("Domain").InnerText)
					{										
						WebESecureLink.loginElement le;
						le.accountName=xmldlist.Item(i).SelectSingleNode("Account").InnerText;
						le.password=xmldlist.Item(i).SelectSingleNode("Password").InnerText;    							
						le.siteUrl=xmldlist.Item(i).SelectSingleNode("Url").InnerText;								    			    							
						le.domainName=xmldlist.Item(i).SelectSingleNode("Domain").InnerText;								
						le.userName=xmldlist.Item(i).SelectSingleNode("UserName").InnerText;								
						le.userNameField=xmldlist.Item(i).SelectSingleNode("UserNameField").InnerText;					
						le.passwordField=xmldlist.Item(i).SelectSingleNode("PasswordField").InnerText;		
						le.submitField=xmldlist.Item(i).SelectSingleNode("SubmitField").InnerText;			
						// Marks the profile as coming from the token.
						le.IsInToken =true;
						le.Serial = xmldlist.Item(i).SelectSingleNode("Serial").InnerText;						

						ListViewItem item=lvw_Token.Items.Add(xmldlist.Item(i).SelectSingleNode("Account").InnerText);
						item.Tag=le;
					}									
				}
			}
		}
		#endregion
		
		#region User Event
		private void btn_Cancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		/// <summary>
		/// Logs in only when a token is present; without a token a double-click does nothing. If
		/// the user is not logged in, the token login dialog comes first, and the selection is used
		/// only if that login succeeded.
		/// </summary>
		private void lvw_System_DoubleClick(object sender, System.EventArgs e)
		{
			if (WebESecureLink.IsTokenPresent)
			{
				if (WebESecureLink.IsLoggedIn)
				{
					if (lvw_System.SelectedItems.Count > 0)
					{
						ListViewItem item=lvw_System.SelectedItems[0];												
						doLogin((WebESecureLink.loginElement)item.Tag);
					}
				}
				else
				{
					mdl_frm_TokenLogin=new frm_TokenLogin();
					mdl_frm_TokenLogin.ShowDialog();
				
					if (WebESecureLink.IsLoggedIn)
					{
						if (lvw_System.SelectedItems.Count > 0)
						{
							ListViewItem item1=lvw_System.SelectedItems[0];
							doLogin((WebESecureLink.loginElement)item1.Tag);
						}
					}
				}
			}
		}

		/// <summary>
		/// Walks every input element in the browser's current document and matches on both type and
		/// name. Text inputs named userNameField get the user name, password inputs named
		/// passwordField get the password, and a submit input named submitField is clicked. Hidden
		/// inputs are never touched. The selector closes afterwards whether or not anything
		/// matched.
		/// </summary>
		private void doLogin(WebESecureLink.loginElement le)
		{
			mshtml.IHTMLDocument iDoc=(mshtml.IHTMLDocument) Explorer.Document;
			mshtml.IHTMLElementCollection iHTMLInputs;
			mshtml.DispHTMLDocument htmlDoc=(mshtml.DispHTMLDocument) iDoc;
			iHTMLInputs=htmlDoc.getElementsByTagName("Input");

			foreach (mshtml.IHTMLInputElement iHTMLInput in iHTMLInputs)
			{
				if (iHTMLInput.type != "hidden")
				{
					if (iHTMLInput.type == "text")
					{
						if (iHTMLInput.name == le.userNameField)
						{
							iHTMLInput.value = le.userName;
						}
					}

					if (iHTMLInput.type == "password")
					{
						if (iHTMLInput.name == le.passwordField)
						{
							iHTMLInput.value= le.password;
						}
					}


					if (iHTMLInput.type == "submit")
					{
						if (iHTMLInput.name == le.submitField)
						{
							// click is exposed on the dispatch interface and not on
							// IHTMLInputElement, which is why the cast is needed.
							mshtml.DispHTMLInputElement button=(mshtml.DispHTMLInputElement) iHTMLInput;
							button.click();
						}
					}
				}											
			}		
			this.Close();
		}

		/// <summary>
		/// Login button: a selection in the computer list wins over one in the token list. The
		/// Enter handlers keep at most one list selected, so normally only one branch applies.
		/// </summary>
		private void btn_Save_Click(object sender, System.EventArgs e)
		{
			if (WebESecureLink.IsTokenPresent)
			{
				if (WebESecureLink.IsLoggedIn)
				{
					if (lvw_System.SelectedItems.Count > 0)
					{
						ListViewItem item=lvw_System.SelectedItems[0];												
						doLogin((WebESecureLink.loginElement)item.Tag);
					}
					else if (lvw_Token.SelectedItems.Count > 0)
					{
						ListViewItem item=lvw_Token.SelectedItems[0];												
						doLogin((WebESecureLink.loginElement)item.Tag);
					}
				}
				else
				{
					mdl_frm_TokenLogin=new frm_TokenLogin();
					mdl_frm_TokenLogin.ShowDialog();
				
					if (WebESecureLink.IsLoggedIn)
					{
						if (lvw_System.SelectedItems.Count > 0)
						{
							ListViewItem item1=lvw_System.SelectedItems[0];
							doLogin((WebESecureLink.loginElement)item1.Tag);
						}
						else if (lvw_Token.SelectedItems.Count > 0)
						{
							ListViewItem item1=lvw_Token.SelectedItems[0];
							doLogin((WebESecureLink.loginElement)item1.Tag);
						}
					}
				}
			}
		}

		/// <summary>
		/// Hides the empty list and pulls the controls below it up. With the designer layout the
		/// shift is 136 minus 26, which is 110 pixels, the vertical gap between the two lists. If
		/// the token list is empty, the computer list moves into its place and the method returns,
		/// so with both lists empty only the token list is hidden.
		/// </summary>
		private void relocateControls()
		{
			int shift,shift1;

			if (lvw_Token.Items.Count == 0)
			{
				lvw_Token.Visible=false;
				lbl_token.Visible=false;
				shift=lvw_System.Location.Y-lvw_Token.Location.Y;

				lvw_System.Top=lvw_System.Location.Y-shift;
				lbl_System.Top=lbl_System.Location.Y-shift;

				btn_Cancel.Top=btn_Cancel.Location.Y-shift;
				btn_Save.Top=btn_Save.Location.Y-shift;

				this.Height=this.Height-shift;
				return;
			}

			// Here the token list stays where it is, and only the buttons and the form height move
			// up by the same gap.
			if (lvw_System.Items.Count == 0)
			{
				lvw_System.Visible=false;
				lbl_System.Visible=false;
				shift1=lvw_System.Location.Y-lvw_Token.Location.Y;

				btn_Cancel.Top=btn_Cancel.Top-shift1;
				btn_Save.Top=btn_Save.Location.Y-shift1;

				this.Height=this.Height-shift1;
			}
		}

		private void lvw_Token_DoubleClick(object sender, System.EventArgs e)
		{
			if (WebESecureLink.IsTokenPresent)
			{
				if (WebESecureLink.IsLoggedIn)
				{
					if (lvw_Token.SelectedItems.Count > 0)
					{
						ListViewItem item=lvw_Token.SelectedItems[0];
						doLogin((WebESecureLink.loginElement)item.Tag);
					}
				}
				else
				{
					mdl_frm_TokenLogin=new frm_TokenLogin();
					mdl_frm_TokenLogin.ShowDialog();

					if (WebESecureLink.IsLoggedIn)
					{
						if (lvw_Token.SelectedItems.Count > 0)
						{
							ListViewItem item1=lvw_Token.SelectedItems[0];
							doLogin((WebESecureLink.loginElement)item1.Tag);
						}
					}
				}
			}
		}

		/// <summary>
		/// Entering one list clears the other list's selection so that the Login button acts on a
		/// single profile.
		/// </summary>
		private void lvw_Token_Enter(object sender, System.EventArgs e)
		{
			lvw_System.SelectedItems.Clear();
		}

		private void lvw_System_Enter(object sender, System.EventArgs e)
		{
			lvw_Token.SelectedItems.Clear();
		}
		#endregion
		#region Form Event
		private void frm_LoginSelector_Load(object sender, System.EventArgs e)
		{
			WebESecureLink.DrawFormBackGround(this, Color.SteelBlue, Color.Black, 90);
		}

		/// <summary>
		/// Escape closes the selector without logging in.
		/// </summary>
		private void frm_LoginSelector_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				this.Close();
			}
		}
		#endregion
	}
}
