/*
 * Hosts a horizontal browser toolbar band that watches for a hardware token and builds a menu of
 * saved website login profiles from that token and from an encrypted per-token file on disk. It
 * fills and submits login forms for a chosen profile, offers to save newly typed credentials and
 * blocks navigation to restricted domains. A one-second timer polls the token slot and calls
 * TokenInserted or TokenRemoved, which set the static state on WebESecureLink and rebuild or clear
 * the menu. Menu handlers check for a token, prompt frm_TokenLogin when WebESecureLink.IsLoggedIn
 * is false, open their dialog and often reload profiles with readAccounts.
 */
using System;
using System.Windows.Forms;
using BandObjectLib;
using System.Collections;
using System.Configuration.Install;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Xml;
using WebESecureBar.Properties;
using System.IO;                
using mshtml;

using RegToken;



namespace WebESecureBar
{
	/// <summary>
	/// BandObject, Guid and ComVisible let the class be registered as a horizontal explorer
	/// toolbar. The Guid is its COM class identity, so changing it makes the host see a different
	/// toolbar.
	/// </summary>
	[BandObject("WebESecureBar", BandObjectStyle.ExplorerToolbar | BandObjectStyle.Horizontal, HelpText="WebESecureBar")]
	[Guid("C9A6357B-25CC-4bcf-96C1-78736985D412")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComVisible(true)]
    public class Toolbar : ExplorerBarForm
    {
        /// <summary>
        /// Each dialog field below is recreated by its handler every time it is used, so a field
        /// only refers to the most recently shown instance.
        /// </summary>
        frm_TokenLogin mdl_frm_TokenLogin;
        frm_EditAccount mdl_frm_EditAccount;
        frm_AccountManagement mdl_frm_AccountManagement;
        frm_ChangePassword mdl_frm_ChangePassword;
        frm_Settings mdl_frm_Settings;
        frm_MyTokenProperties mdl_frm_MyTokenProperties;
        /// <summary>
        /// The wait form is created once along with the toolbar. menuItem4_Click shows and hides it
        /// around each delete instead of building a new one.
        /// </summary>
        frm_wait mdl_frm_wait = new frm_wait();
        frm_BackUp mdl_frm_BackUp;
        frm_Restore mdl_frm_Restore;

        #region Public Enums

        /// <summary>
        /// arAccounts holds every loginElement loaded by readAccounts, token entries first and disk
        /// entries after them. Toolbar_IE_BeforeNavigate searches it to decide whether credentials
        /// just typed are already saved.
        /// </summary>
        ArrayList arAccounts = new ArrayList();
        /// <summary>
        /// arMenuDomains and arMenu are parallel lists used only when profiles are grouped. The
        /// domain name at index n in arMenuDomains owns the submenu at index n in arMenu, so the
        /// two lists must be added to and cleared together.
        /// </summary>
        ArrayList arMenuDomains = new ArrayList();
        ArrayList arMenu = new ArrayList();

        /// <summary>
        /// These are COM HRESULT values. The unchecked casts store the 0x8xxxxxxx failure codes,
        /// which are larger than int.MaxValue, as their negative bit patterns. For example, E_FAIL
        /// 0x80004005 becomes -2147467259.
        /// </summary>
        public enum HRESULT : int
        {
            S_OK = 0x0,
            S_FALSE = 0x1,
            E_NOTIMPL = unchecked((int)0x80004001),
            E_INVALIDARG = unchecked((int)0x80070057),
            E_NOINTERFACE = unchecked((int)0x80004002),
            E_FAIL = unchecked((int)0x80004005),
            E_UNEXPECTED = unchecked((int)0x8000FFFF)
        }

        /// <summary>
        /// This is the managed declaration of COM IPersist. The Guid must match the system
        /// interface ID, or a cast to it through QueryInterface fails.
        /// </summary>
        [ComImport(), Guid("0000010C-0000-0000-C000-000000000046"),
        InterfaceType(ComInterfaceType.InterfaceIsIUnknown), ComVisible(true)]
        public interface IPersist
        {
            void GetClassID(ref Guid pClassID);
        }

        /// <summary>
        /// GetClassID is declared again with new because COM interop builds the vtable only from
        /// this declaration. The inherited IPersist slot must therefore come first again, in the
        /// same order.
        /// </summary>
        [ComImport(), Guid("7FD52380-4E07-101B-AE2D-08002B2EC713"),
        InterfaceType(ComInterfaceType.InterfaceIsIUnknown), ComVisible(true)]
        public interface IPersistStreamInit : IPersist
        {
            new void GetClassID(ref Guid pClassID);
            /// <summary>
            /// PreserveSig hands back the raw HRESULT instead of throwing on failure, so a caller
            /// must check the returned value itself.
            /// </summary>
            [PreserveSig()]
            int IsDirty();
            [PreserveSig()]
            HRESULT Load(UCOMIStream pstm);
            [PreserveSig()]
            HRESULT Save(UCOMIStream pstm, [MarshalAs(UnmanagedType.Bool)] bool fClearDirty);
            /// <summary>
            /// GetSizeMax passes a 64-bit size by reference. Marshaling it as U8 keeps all 8 bytes
            /// in both directions.
            /// </summary>
            [PreserveSig()]
            HRESULT GetSizeMax([In, Out, MarshalAs(UnmanagedType.U8)] ref long pcbSize);
            [PreserveSig()]
            HRESULT InitNew();
        }

        #endregion // Public Enums

		// Constructor
		public Toolbar()
		{
			//
			// The InitializeComponent() call is required for Windows Forms designer support.
			//
			this.InitializeComponent();

            // The static token library and the install path are set up before the WebESecureLink
            // instance is created. These calls run again every time a Toolbar is constructed.
            WebESecureLink.ET.InitToken();
            WebESecureLink.readWEBeSECUREpath();
            tokenLink = new WebESecureLink();
		}
		
		/// Clean up any resources being used.
		protected override void Dispose( bool disposing )
		{
			// Child components are released only on an explicit Dispose. The finalizer path skips
			// them and goes straight to the base class.
			if ( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		
		#region Component Designer generated code
		/// This method is required for Windows Forms designer support.
		/// Do not change the method contents inside the source code editor. The Forms designer might
		/// not be able to load this method if it was changed manually.
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Toolbar));
            this.toolStripContainer1 = new System.Windows.Forms.ToolStripContainer();
            this.toolStripLeft = new System.Windows.Forms.ToolStrip();
            this.mnu_Main = new System.Windows.Forms.ToolStripDropDownButton();
            this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.mnu_ManageProfiles = new System.Windows.Forms.ToolStripMenuItem();
            this.mnu_RepairProfiles = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.mnu_IgnoredURLList = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.mnu_BackUp = new System.Windows.Forms.ToolStripMenuItem();
            this.mnu_Restore = new System.Windows.Forms.ToolStripMenuItem();
            this.mnu_Settings = new System.Windows.Forms.ToolStripMenuItem();
            this.mnu_EToken = new System.Windows.Forms.ToolStripMenuItem();
            this.mnu_Login = new System.Windows.Forms.ToolStripMenuItem();
            this.mnu_Logout = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.mnu_Refresh = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            this.mnu_ETokenProperties = new System.Windows.Forms.ToolStripMenuItem();
            this.mnu_ChangePassword = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.lbl_Token = new System.Windows.Forms.ToolStripLabel();
            this.toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            this.tmr_Check = new System.Windows.Forms.Timer(this.components);
            this.toolStripContainer1.TopToolStripPanel.SuspendLayout();
            this.toolStripContainer1.SuspendLayout();
            this.toolStripLeft.SuspendLayout();
            this.SuspendLayout();
            // 
            // toolStripContainer1
            // 
            // 
            // toolStripContainer1.ContentPanel
            // 
            this.toolStripContainer1.ContentPanel.Size = new System.Drawing.Size(688, 0);
            this.toolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.toolStripContainer1.Location = new System.Drawing.Point(0, 0);
            this.toolStripContainer1.Name = "toolStripContainer1";
            this.toolStripContainer1.Size = new System.Drawing.Size(688, 24);
            this.toolStripContainer1.TabIndex = 0;
            this.toolStripContainer1.Text = "toolStripContainer1";
            // 
            // toolStripContainer1.TopToolStripPanel
            // 
            this.toolStripContainer1.TopToolStripPanel.Controls.Add(this.toolStripLeft);
            // 
            // toolStripLeft
            // 
            this.toolStripLeft.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStripLeft.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnu_Main,
            this.toolStripSeparator5,
            this.lbl_Token,
            this.toolStripLabel1});
            this.toolStripLeft.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow;
            this.toolStripLeft.Location = new System.Drawing.Point(0, 0);
            this.toolStripLeft.Name = "toolStripLeft";
            this.toolStripLeft.Size = new System.Drawing.Size(688, 25);
            this.toolStripLeft.Stretch = true;
            this.toolStripLeft.TabIndex = 2;
            // 
            // mnu_Main
            // 
            this.mnu_Main.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem1,
            this.mnu_Settings,
            this.mnu_EToken,
            this.toolStripSeparator1});
            this.mnu_Main.Image = global::WebESecureBar.Properties.Resources.Token;
            this.mnu_Main.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.mnu_Main.Name = "mnu_Main";
            this.mnu_Main.Size = new System.Drawing.Size(213, 22);
            this.mnu_Main.Text = "Web-e-Secure Website Login Profiles";
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnu_ManageProfiles,
            this.mnu_RepairProfiles,
            this.toolStripSeparator2,
            this.mnu_IgnoredURLList,
            this.toolStripSeparator4,
            this.mnu_BackUp,
            this.mnu_Restore});
            this.toolStripMenuItem1.Image = ((System.Drawing.Image)(resources.GetObject("toolStripMenuItem1.Image")));
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            this.toolStripMenuItem1.Size = new System.Drawing.Size(124, 22);
            this.toolStripMenuItem1.Text = "Profiles";
            // 
            // mnu_ManageProfiles
            // 
            this.mnu_ManageProfiles.Image = global::WebESecureBar.Properties.Resources.Manage;
            this.mnu_ManageProfiles.Name = "mnu_ManageProfiles";
            this.mnu_ManageProfiles.Size = new System.Drawing.Size(182, 22);
            this.mnu_ManageProfiles.Text = "Manage Profiles";
            this.mnu_ManageProfiles.Click += new System.EventHandler(this.mnu_ManageProfiles_Click);
            // 
            // mnu_RepairProfiles
            // 
            this.mnu_RepairProfiles.Image = global::WebESecureBar.Properties.Resources.Go_To;
            this.mnu_RepairProfiles.Name = "mnu_RepairProfiles";
            this.mnu_RepairProfiles.Size = new System.Drawing.Size(182, 22);
            this.mnu_RepairProfiles.Text = "Repair Login Profiles";
            this.mnu_RepairProfiles.Click += new System.EventHandler(this.mnu_RepairProfiles_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(179, 6);
            this.toolStripSeparator2.Visible = false;
            // 
            // mnu_IgnoredURLList
            // 
            this.mnu_IgnoredURLList.Name = "mnu_IgnoredURLList";
            this.mnu_IgnoredURLList.Size = new System.Drawing.Size(182, 22);
            this.mnu_IgnoredURLList.Text = "Excluded URL List";
            this.mnu_IgnoredURLList.Visible = false;
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(179, 6);
            // 
            // mnu_BackUp
            // 
            this.mnu_BackUp.Image = global::WebESecureBar.Properties.Resources.BackUp;
            this.mnu_BackUp.Name = "mnu_BackUp";
            this.mnu_BackUp.Size = new System.Drawing.Size(182, 22);
            this.mnu_BackUp.Text = "BackUp Profiles";
            this.mnu_BackUp.Click += new System.EventHandler(this.mnu_BackUp_Click);
            // 
            // mnu_Restore
            // 
            this.mnu_Restore.Image = global::WebESecureBar.Properties.Resources.Restore;
            this.mnu_Restore.Name = "mnu_Restore";
            this.mnu_Restore.Size = new System.Drawing.Size(182, 22);
            this.mnu_Restore.Text = "Restore Profiles";
            this.mnu_Restore.Click += new System.EventHandler(this.mnu_Restore_Click);
            // 
            // mnu_Settings
            // 
            this.mnu_Settings.Image = global::WebESecureBar.Properties.Resources.Settings;
            this.mnu_Settings.Name = "mnu_Settings";
            this.mnu_Settings.Size = new System.Drawing.Size(124, 22);
            this.mnu_Settings.Tag = "main";
            this.mnu_Settings.Text = "Settings";
            this.mnu_Settings.Click += new System.EventHandler(this.mnu_Settings_Click);
            // 
            // mnu_EToken
            // 
            this.mnu_EToken.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnu_Login,
            this.mnu_Logout,
            this.toolStripSeparator3,
            this.mnu_Refresh,
            this.toolStripSeparator6,
            this.mnu_ETokenProperties,
            this.mnu_ChangePassword});
            this.mnu_EToken.Image = global::WebESecureBar.Properties.Resources.Token;
            this.mnu_EToken.Name = "mnu_EToken";
            this.mnu_EToken.Size = new System.Drawing.Size(124, 22);
            this.mnu_EToken.Tag = "main";
            this.mnu_EToken.Text = "E-Token";
            // 
            // mnu_Login
            // 
            this.mnu_Login.Image = global::WebESecureBar.Properties.Resources.Login;
            this.mnu_Login.Name = "mnu_Login";
            this.mnu_Login.Size = new System.Drawing.Size(171, 22);
            this.mnu_Login.Text = "Login";
            this.mnu_Login.Click += new System.EventHandler(this.mnu_Login_Click);
            // 
            // mnu_Logout
            // 
            this.mnu_Logout.Image = global::WebESecureBar.Properties.Resources.Logout;
            this.mnu_Logout.Name = "mnu_Logout";
            this.mnu_Logout.Size = new System.Drawing.Size(171, 22);
            this.mnu_Logout.Text = "Logout";
            this.mnu_Logout.Click += new System.EventHandler(this.mnu_Logout_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(168, 6);
            // 
            // mnu_Refresh
            // 
            this.mnu_Refresh.Image = global::WebESecureBar.Properties.Resources.Refresh3;
            this.mnu_Refresh.Name = "mnu_Refresh";
            this.mnu_Refresh.Size = new System.Drawing.Size(171, 22);
            this.mnu_Refresh.Text = "Refresh";
            this.mnu_Refresh.Click += new System.EventHandler(this.mnu_Refresh_Click);
            // 
            // toolStripSeparator6
            // 
            this.toolStripSeparator6.Name = "toolStripSeparator6";
            this.toolStripSeparator6.Size = new System.Drawing.Size(168, 6);
            // 
            // mnu_ETokenProperties
            // 
            this.mnu_ETokenProperties.Image = global::WebESecureBar.Properties.Resources.Properties;
            this.mnu_ETokenProperties.Name = "mnu_ETokenProperties";
            this.mnu_ETokenProperties.Size = new System.Drawing.Size(171, 22);
            this.mnu_ETokenProperties.Text = "Properties";
            this.mnu_ETokenProperties.Click += new System.EventHandler(this.mnu_ETokenProperties_Click);
            // 
            // mnu_ChangePassword
            // 
            this.mnu_ChangePassword.Image = global::WebESecureBar.Properties.Resources.Change;
            this.mnu_ChangePassword.Name = "mnu_ChangePassword";
            this.mnu_ChangePassword.Size = new System.Drawing.Size(171, 22);
            this.mnu_ChangePassword.Text = "Change Password";
            this.mnu_ChangePassword.Click += new System.EventHandler(this.mnu_ChangePassword_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(121, 6);
            this.toolStripSeparator1.Tag = "main";
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            this.toolStripSeparator5.Size = new System.Drawing.Size(6, 25);
            // 
            // lbl_Token
            // 
            this.lbl_Token.ActiveLinkColor = System.Drawing.Color.Red;
            this.lbl_Token.ForeColor = System.Drawing.Color.Black;
            this.lbl_Token.LinkColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(255)))));
            this.lbl_Token.Name = "lbl_Token";
            this.lbl_Token.Size = new System.Drawing.Size(103, 22);
            this.lbl_Token.Text = "E-Token not found !";
            // 
            // toolStripLabel1
            // 
            this.toolStripLabel1.ActiveLinkColor = System.Drawing.Color.Red;
            this.toolStripLabel1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.toolStripLabel1.Font = new System.Drawing.Font("Verdana", 6.5F);
            this.toolStripLabel1.ForeColor = System.Drawing.Color.Black;
            this.toolStripLabel1.LinkColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(255)))));
            this.toolStripLabel1.Name = "toolStripLabel1";
            this.toolStripLabel1.Size = new System.Drawing.Size(67, 22);
            this.toolStripLabel1.Text = "Rev. No. 2.0";
            // 
            // tmr_Check
            // 
            this.tmr_Check.Enabled = true;
            this.tmr_Check.Interval = 1000;
            this.tmr_Check.Tick += new System.EventHandler(this.tmr_Check_Tick);
            // 
            // Toolbar
            // 
            this.BackColor = System.Drawing.Color.Transparent;
            this.Controls.Add(this.toolStripContainer1);
            this.MinSize = new System.Drawing.Size(624, 24);
            this.Name = "Toolbar";
            this.Size = new System.Drawing.Size(688, 24);
            this.Title = "";
            this.IE_NavigateComplete += new BandObjectLib.ExplorerBarForm.IE_NavigateCompleteEventHandler(this.Toolbar_IE_NavigateComplete);
            this.ExplorerAttached += new System.EventHandler(this.Toolbar_ExplorerAttached);
            this.IE_BeforeNavigate += new BandObjectLib.ExplorerBarForm.IE_BeforeNavigateEventHandler(this.Toolbar_IE_BeforeNavigate);
            this.IE_DocumentComplete += new BandObjectLib.ExplorerBarForm.IE_DocumentCompleteEventHandler(this.Toolbar_IE_DocumentComplete);
            this.toolStripContainer1.TopToolStripPanel.ResumeLayout(false);
            this.toolStripContainer1.TopToolStripPanel.PerformLayout();
            this.toolStripContainer1.ResumeLayout(false);
            this.toolStripContainer1.PerformLayout();
            this.toolStripLeft.ResumeLayout(false);
            this.toolStripLeft.PerformLayout();
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.ToolStripContainer toolStripContainer1;
        /// <summary>
        /// This container owns the timer created in InitializeComponent, so disposing it also stops
        /// tmr_Check.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// menuItem1 to menuItem4 and menuDomain are scratch references that AddMenu reassigns for
        /// every profile. Only the items created last stay referenced here, and all earlier ones
        /// live only in the menu tree.
        /// </summary>
        private System.Windows.Forms.ToolStripMenuItem menuItem1;
        private System.Windows.Forms.ToolStripMenuItem menuItem2;
        private System.Windows.Forms.ToolStripMenuItem menuItem3;
        private System.Windows.Forms.ToolStripMenuItem menuItem4;
        private System.Windows.Forms.ToolStripMenuItem menuDomain;
        /// <summary>
        /// This instance is created once in the constructor, after the static token initialization
        /// has run.
        /// </summary>
        private WebESecureLink tokenLink;
        private System.Windows.Forms.ToolStrip toolStripLeft;
        /// <summary>
        /// InitializeComponent enables the timer at 1000 ms. Ticks arrive through the message loop,
        /// so the first poll runs after the constructor's token setup has finished.
        /// </summary>
        private System.Windows.Forms.Timer tmr_Check;
        private System.Windows.Forms.ToolStripLabel lbl_Token;
        /// <summary>
        /// The first four drop-down items (Profiles, Settings, E-Token and a separator) are fixed.
        /// removeAccounts relies on that count and deletes everything from index 4 onward.
        /// </summary>
        private System.Windows.Forms.ToolStripDropDownButton mnu_Main;
        private System.Windows.Forms.ToolStripMenuItem mnu_Settings;
        private System.Windows.Forms.ToolStripMenuItem mnu_EToken;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
        private System.Windows.Forms.ToolStripMenuItem mnu_ETokenProperties;
        private System.Windows.Forms.ToolStripMenuItem mnu_ChangePassword;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem mnu_ManageProfiles;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripMenuItem mnu_BackUp;
        private System.Windows.Forms.ToolStripMenuItem mnu_Restore;
        private System.Windows.Forms.ToolStripMenuItem mnu_Login;
        private System.Windows.Forms.ToolStripMenuItem mnu_Logout;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripMenuItem mnu_IgnoredURLList;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripMenuItem mnu_Refresh;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator6;
        private System.Windows.Forms.ToolStripLabel toolStripLabel1;
        private System.Windows.Forms.ToolStripMenuItem mnu_RepairProfiles;
        #endregion // Component Designer generated code

        #region Web-e-Secure variables

        /// <summary>
        /// These hold the user name, password and form field names captured from a page in
        /// Toolbar_IE_BeforeNavigate. They are passed to frm_LoginCreator, the two credentials by
        /// ref.
        /// </summary>
        string UserNameStr = "";
        string PasswordStr = "";
        string UserNameStrFld = "";
        string PasswordStrFld = "";
        string SubmitStrFld = "";
        /// <summary>
        /// This is the token state seen at the last poll. The timer calls TokenInserted or
        /// TokenRemoved only when the state changes, so each insertion or removal is handled once.
        /// </summary>
        bool wasTokenPresent = false;

        #endregion // Web-e-Secure variables

        #region Shell event handlers

        /// <summary>
        /// Raises the focus event on the toolbar itself when the search box gains focus.
        /// </summary>
        private void textSearchbox_GotFocus(object sender, EventArgs e)
        {
            this.OnGotFocus(e);
        }

        /// <summary>
        /// Runs when the band has been attached to a browser. IErest is also called after every
        /// token change, every settings change and at the start of every navigation.
        /// </summary>
        private void Toolbar_ExplorerAttached(object sender, System.EventArgs e)
        {
            WebESecureLink.IErest();
        }

        private void Explorer_NavigateComplete()
        {
        }

        private void textSearchbox_KeyDown(object sender, KeyEventArgs e)
        {
            
        }        
		
		#endregion // Event handlers

		#region Demo methods

        /// <summary>
        /// Navigates the attached browser to a fixed address and appends one menu item tagged
        /// "dynamic" whose caption carries the current time. The four ref arguments pass null for
        /// flags, target frame, post data and headers.
        /// </summary>
        private void toolStripBtnNavigate_Click(object sender, EventArgs e)
        {
            object nullObject = null;
            this.Explorer.Navigate("http://www.toolbar-vendor.example",
                ref nullObject, ref nullObject, ref nullObject, ref nullObject);

            menuItem1 = new ToolStripMenuItem();
            this.mnu_Main.DropDownItems.AddRange(
              new ToolStripMenuItem[] { menuItem1 });
            // 
            // menuItem1
            // 
            this.menuItem1.Name = "menuItem1ToolStripMenuItem" + DateTime.Now.Second.ToString();
            this.menuItem1.Size = new System.Drawing.Size(145, 22);
            this.menuItem1.Text = "Yahoo Mail ! " + DateTime.Now.ToString();
            this.menuItem1.Tag = "dynamic";
        }

        /// <summary>
        /// Opens url in a new browser window by passing navOpenInNewWindow as the flags argument.
        /// </summary>
        private void NavigateUrl(string url)
        {
            object nullObject = null;

            object flags = BrowserNavConstants.navOpenInNewWindow;
            this.Explorer.Navigate(url, ref flags, ref nullObject, ref nullObject, ref nullObject);
        }

        /// <summary>
        /// Puts a query into a URL template at the $utf8query placeholder, turning spaces into plus
        /// signs. For example, template "?q=$utf8query" with query "red car" gives "?q=red+car". A
        /// null query throws before the template is touched, so the template comes back unchanged.
        /// </summary>
        private string PrepareSearchURL(string url, string query)
        {
            try
            {
                query = query.Replace(" ", "+");
                url = url.Replace("$utf8query", query);
            }
            catch { }
            return url;
        }

        #endregion // Demo methods

        /// <summary>
        /// Polls the token slot once a second. SelectToken returns -1 when no token is found, and
        /// any other value is kept in Slot_No for later session and read calls. For example, ticks
        /// that return 2, 2, -1 call TokenInserted on the first tick and TokenRemoved on the third.
        /// </summary>
        private void tmr_Check_Tick(object sender, EventArgs e)
        {
            try
            {
                WebESecureLink.Slot_No = WebESecureLink.ET.SelectToken(); // Check for token Slot number  	
                if (WebESecureLink.Slot_No != -1)
                {
                    if (!wasTokenPresent)
                    {
                        wasTokenPresent = true;
                        TokenInserted();
                    }
                }
                else
                {
                    if (wasTokenPresent)
                    {
                        wasTokenPresent = false;
                        TokenRemoved();
                    }
                }
            }
            catch { }
        }

        /// <summary>
        /// Clears the token identity and the login state before removing the profile menu items.
        /// Any handler that runs afterwards sees no token and no session.
        /// </summary>
        private void TokenRemoved()
        {
            WebESecureLink.IsTokenPresent = false;
            WebESecureLink.TokenSerial = "";
            lbl_Token.Text = "E-Token not found !";
            WebESecureLink.IsLoggedIn = false;
            removeAccounts();
            WebESecureLink.IErest();
        }
        /// <summary>
        /// Removes items from the end down to index 4, so the indexes of items still to be removed
        /// do not shift. With 7 items it removes 6, 5 and 4. With 4 or fewer items nothing happens.
        /// </summary>
        private void removeAccounts()
        {
            if (mnu_Main.DropDownItems.Count > 4)
            {
                for(int i=mnu_Main.DropDownItems.Count - 1;i>=4;i--)
                {
                    mnu_Main.DropDownItems.RemoveAt(i);
                }
            }
        }

        /// <summary>
        /// Order matters here. The session is opened on Slot_No and the token info is read before
        /// the serial is fetched. TokenSerial must be set before readAccounts, because every
        /// profile path, XML root name and decryption key below is built from it.
        /// </summary>
        private void TokenInserted()
        {
            WebESecureLink.IsTokenPresent = true;
            lbl_Token.Text = "E-Token Found !";
            WebESecureLink.ET.InitSession(WebESecureLink.Slot_No);
            WebESecureLink.ET.GetTokenInfo(WebESecureLink.Slot_No);
            // The serial is upper-cased and trimmed, then passed through ParseInt. The stored
            // result becomes the file name, the XML root suffix and the CODEC key.
            WebESecureLink.TokenSerial = WebESecureLink.ParseInt(WebESecureLink.ET.Get_Serial().ToUpper().Trim());
            readAccounts();
            WebESecureLink.IErest();
        }

        /// <summary>
        /// Rebuilds the profile menu from scratch. It clears the menu and the three lists, then
        /// reloads settings, because SettingsGroupProfiles decides the layout AddMenu uses. It then
        /// adds token profiles followed by disk profiles. Both sources are XML with a root named
        /// Token&lt;serial&gt; and Login children.
        /// </summary>
        void readAccounts()
        {
            removeAccounts();
            arAccounts.Clear();
            arMenuDomains.Clear();
            arMenu.Clear();
            
            loadSettingsData();

            WebESecureLink.ET.GetTokenInfo(WebESecureLink.Slot_No);
            int i;
            int pubcount;

            bool UserProfileFound = false;


            string userProfileContent = "<Token" + WebESecureLink.TokenSerial + "></Token" + WebESecureLink.TokenSerial + ">";//this var represents the NewTokenDLL.dll token profile signature

            pubcount = WebESecureLink.ET.GetPublicObjectCount(); // Find how many items are saved on E_Token
            // Scans public objects by index for the first one labelled "ERUCES-e-BEW". With zero
            // objects the loop body never runs and no token profiles are loaded.
            for (i = 0; i <= pubcount - 1; i++) // finds account profiles from token logins
            {
                string LabelFound = WebESecureLink.ET.Get_KeyLabelByIndex(i, false);
                if (LabelFound == "ERUCES-e-BEW")
                {
                    userProfileContent = WebESecureLink.ET.Get_KeyValueByIndex(i, false);//gets the userprofile from the token trailers
                    // The index of that object is kept so deleteAccount can later delete and
                    // recreate the same object.
                    WebESecureLink.TokenAccountIndex = i;
                    UserProfileFound = true;
                    break;
                }
            }
            if (UserProfileFound)
            {
                XmlDocument xmlDoc = new XmlDocument();
                //restore the userprofile from the token trailers to an xmlDocument 
                //the file will be encrypted on the token
                xmlDoc.LoadXml(CODEC.DecryptString(userProfileContent, WebESecureLink.TokenSerial));
                // For a serial ABC123 this selects TokenABC123/Login. The Token prefix keeps the
                // element name a valid XML name even when the serial begins with a digit.
                XmlNodeList logins = xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login"); // gets all the accounts 
                                                                                                     //of the user profile from the xmldoc
                
                for (i = 0; i <= logins.Count - 1; i++) // finds account profiles in Token xml
                {
                    // Every child element is required. SelectSingleNode returns null for a missing
                    // one, and reading InnerText then throws, which ends the reload with the menu
                    // only partly built.
                    WebESecureLink.loginElement le;
                    le.accountName = logins.Item(i).SelectSingleNode("Account").InnerText;
                    le.password = logins.Item(i).SelectSingleNode("Password").InnerText;
                    le.siteUrl = logins.Item(i).SelectSingleNode("Url").InnerText;
                    le.domainName = logins.Item(i).SelectSingleNode("Domain").InnerText;
                    le.userName = logins.Item(i).SelectSingleNode("UserName").InnerText;
                    le.userNameField = logins.Item(i).SelectSingleNode("UserNameField").InnerText;
                    le.passwordField = logins.Item(i).SelectSingleNode("PasswordField").InnerText;
                    le.submitField = logins.Item(i).SelectSingleNode("SubmitField").InnerText;
                    // IsInToken records where the profile came from. deleteAccount uses it to
                    // choose between rewriting the token object and rewriting the disk file, and
                    // AddMenu uses it to choose the icon and color.
                    le.IsInToken = true;
                    // Serial is the per-login key that deleteAccount matches to find the entry to
                    // remove.
                    le.Serial = logins.Item(i).SelectSingleNode("Serial").InnerText;

                    arAccounts.Add(le);
                    AddMenu(le);
                }
            }
            //reading accounts from CPU
            if (System.IO.File.Exists(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial))
            {
                // The disk copy lives at <install path>\Meta\Data\<serial> with no extension and
                // is read through CODEC.EncRead keyed by the serial. A missing file only means
                // there are no disk profiles.
                XmlDocument xmlDoc = new XmlDocument();
                //restore the userprofile from pc file (data\[regid])  
                xmlDoc.LoadXml(CODEC.EncRead(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial, WebESecureLink.TokenSerial));
                XmlNodeList logins = xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login"); // gets all the accounts 
               
                
                //of the user profile from the xmldoc
                for (i = 0; i <= logins.Count - 1; i++) // finds account profiles in CPU xml
                {
                    WebESecureLink.loginElement le;
                    le.accountName = logins.Item(i).SelectSingleNode("Account").InnerText;
                    le.password = logins.Item(i).SelectSingleNode("Password").InnerText;
                    le.siteUrl = logins.Item(i).SelectSingleNode("Url").InnerText;
                    le.domainName = logins.Item(i).SelectSingleNode("Domain").InnerText;
                    le.userName = logins.Item(i).SelectSingleNode("UserName").InnerText;
                    le.userNameField = logins.Item(i).SelectSingleNode("UserNameField").InnerText;
                    le.passwordField = logins.Item(i).SelectSingleNode("PasswordField").InnerText;
                    le.submitField = logins.Item(i).SelectSingleNode("SubmitField").InnerText;
                    // Disk entries get IsInToken false and come after all token entries in
                    // arAccounts and in the menu.
                    le.IsInToken = false;
                    le.Serial = logins.Item(i).SelectSingleNode("Serial").InnerText;
                    arAccounts.Add(le);
                    AddMenu(le);
                }
            }
        }

        /// <summary>
        /// Decides whether the current page's domain has any saved login by checking the disk file
        /// first and then the token object. If either has one, frm_LoginSelector opens modally. The
        /// domain from getDomainFromURL is compared as an exact string with each stored Domain
        /// element.
        /// </summary>
        private void checkAccountExists()
        {
            bool isFoundOnCPU = false;
            bool isFoundInToken = false;
            int i;

            if (System.IO.File.Exists(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial + ""))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(CODEC.EncRead(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial, WebESecureLink.TokenSerial));
                XmlNodeList logins = xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login");
                for (i = 0; i <= logins.Count - 1; i++)
                {
                    if ((WebESecureLink.getDomainFromURL(Explorer.LocationURL)) == logins.Item(i).SelectSingleNode("Domain").InnerText)
                    {
                        isFoundOnCPU = true;
                        break;
                    }
                }
            }
            WebESecureLink.ET.GetTokenInfo(WebESecureLink.Slot_No);
            int pubcount;
            bool UserProfileFound = false;
            string userProfileContent="";
            pubcount = WebESecureLink.ET.GetPublicObjectCount(); // Find how many items are saved on E_Token
            for (i = 0; i <= pubcount - 1; i++)
            {
                string LabelFound;
                LabelFound = WebESecureLink.ET.Get_KeyLabelByIndex(i, false);
                if (LabelFound == "ERUCES-e-BEW")
                {
                    userProfileContent = WebESecureLink.ET.Get_KeyValueByIndex(i, false);//gets the userprofile from the token trailers
                    UserProfileFound = true;
                    break;
                }
            }
            if (UserProfileFound)
            {
                XmlDocument xmlDoc = new XmlDocument();
                //restore the userprofile from the token trailers to an xmlDocument 
                //the file will be encrypted on the token
                xmlDoc.LoadXml(CODEC.DecryptString(userProfileContent, WebESecureLink.TokenSerial));
                XmlNodeList logins = xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login"); // gets all the accounts 
                //of the user profile from the xmldoc
                for (i = 0; i <= logins.Count - 1; i++)
                {
                    if ((WebESecureLink.getDomainFromURL(Explorer.LocationURL)) == logins.Item(i).SelectSingleNode("Domain").InnerText)
                    {
                        isFoundInToken = true;
                        break;
                    }
                }
            }

            // isShowingAccounts stays true while the selector is open, so a DocumentComplete
            // raised during that time skips checkAccountExists instead of opening a second
            // selector.
            if (isFoundOnCPU | isFoundInToken)
            {
                isShowingAccounts = true;
                frm_LoginSelector frmLogS = new frm_LoginSelector();
                frmLogS.getURL(Explorer.LocationURL, ref this.Explorer);
                frmLogS.ShowDialog();
                isShowingAccounts = false;
            }
        }
        
        /// <summary>
        /// The Go to handler. With SettingsAskOnEveryLogin the session is dropped first, so every
        /// use asks for the token password. On success it stores the clicked profile in directLE,
        /// sets directLogin and navigates. Toolbar_IE_DocumentComplete then consumes the flag and
        /// fills the form.
        /// </summary>
        private void menuItem2_Click(object sender, EventArgs e) // Go to item
        {
            if (WebESecureLink.SettingsAskOnEveryLogin)
            {
                WebESecureLink.IsLoggedIn = false;
            }
            if (WebESecureLink.IsTokenPresent)
            {
                if (WebESecureLink.IsLoggedIn)
                {
                    // AddMenu stores a boxed loginElement in Tag, so this cast unboxes a copy of
                    // the struct.
                    ToolStripDropDownItem t= (ToolStripDropDownItem)sender;
                    WebESecureLink.directLogin = true;
                    WebESecureLink.directLE = (WebESecureLink.loginElement)t.Tag;
                    object nullObject = null;
                    this.Explorer.Navigate(WebESecureLink.directLE.siteUrl, ref nullObject, ref nullObject, ref nullObject, ref nullObject);
                }
                else
                {
                    mdl_frm_TokenLogin = new frm_TokenLogin();
                    mdl_frm_TokenLogin.ShowDialog();
                    if (WebESecureLink.IsLoggedIn)
                    {
                        ToolStripDropDownItem t = (ToolStripDropDownItem)sender;
                        WebESecureLink.directLogin = true;
                        WebESecureLink.directLE = (WebESecureLink.loginElement)t.Tag;
                        object nullObject = null;
                        this.Explorer.Navigate(WebESecureLink.directLE.siteUrl, ref nullObject, ref nullObject, ref nullObject, ref nullObject);
                    }
                }
            }
        }

        /// <summary>
        /// The Edit handler. After the edit dialog closes, the menu is rebuilt from storage so it
        /// shows whatever is stored at that point.
        /// </summary>
        private void menuItem3_Click(object sender, EventArgs e) // Edit Menu
        {
            if (WebESecureLink.IsTokenPresent)
            {
                ToolStripDropDownItem t = (ToolStripDropDownItem)sender;
                WebESecureLink.loginElement le = (WebESecureLink.loginElement)t.Tag;
                if (WebESecureLink.IsLoggedIn)
                {
                    editAccount(ref le);
               
                    readAccounts();
                }
                else
                {
                    mdl_frm_TokenLogin = new frm_TokenLogin();
                    mdl_frm_TokenLogin.ShowDialog();
                    if (WebESecureLink.IsLoggedIn)
                    {
                        editAccount(ref le);
                      
                        readAccounts();
                    }
                }
            }
        }

        /// <summary>
        /// le arrives by ref but goes to GetData by value, so nothing the dialog does changes the
        /// caller's copy. Edits reach the menu only through the readAccounts call that follows.
        /// </summary>
        private void editAccount(ref WebESecureLink.loginElement le)
        {
            mdl_frm_EditAccount = new frm_EditAccount();
            mdl_frm_EditAccount.GetData(le);
            mdl_frm_EditAccount.ShowDialog();
        }


        /// <summary>
        /// The Delete handler. Only a Yes answer deletes, and both No and Cancel leave the profile
        /// alone. DoEvents lets the wait form paint before the blocking delete and reload, and lets
        /// the menu repaint before the form is hidden.
        /// </summary>
        private void menuItem4_Click(object sender, EventArgs e) // Delete Item
        {
            if (WebESecureLink.IsTokenPresent)
            {
                ToolStripDropDownItem t = (ToolStripDropDownItem)sender;
                WebESecureLink.loginElement le = (WebESecureLink.loginElement)t.Tag;
                if (MessageBox.Show("Do you want to delete the Profile '" + le.accountName + "' ?", "Please confirm", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    if (WebESecureLink.IsLoggedIn)
                    {
                        mdl_frm_wait.Show();
                        Application.DoEvents();
                        deleteAccount(ref le);
                        readAccounts();
                        Application.DoEvents();
                        mdl_frm_wait.Hide();
                    }
                    else
                    {
                        mdl_frm_TokenLogin = new frm_TokenLogin();
                        mdl_frm_TokenLogin.ShowDialog();
                        if (WebESecureLink.IsLoggedIn)
                        {
                            mdl_frm_wait.Show();
                            Application.DoEvents();
                            deleteAccount(ref le);
                            readAccounts();
                            Application.DoEvents();
                            mdl_frm_wait.Hide();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Removes the first login whose Serial matches le.Serial from the store that held it. For
        /// a disk profile it reloads the file, removes the node, then encrypts and overwrites the
        /// file. For a token profile, GetMaxRowNoInToken fills xmlDoc and the object index, the old
        /// object is deleted and a new object with the same label is created from the edited XML.
        /// </summary>
        private void deleteAccount(ref WebESecureLink.loginElement le)
        {
            int i;
            if (!le.IsInToken)
            {
                if (System.IO.File.Exists(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial + ""))
                {
                    XmlDocument xmlDoc = new XmlDocument();
                    xmlDoc.LoadXml(CODEC.EncRead(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial, WebESecureLink.TokenSerial));
                    XmlNodeList logins = xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login");
                    XmlNodeList profile = xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial);
                    for (i = 0; i <= logins.Count - 1; i++)
                    {
                        if (le.Serial == logins.Item(i).SelectSingleNode("Serial").InnerText)
                        {
                            // profile[0] is the serial-named root, the parent of every selected
                            // Login node. RemoveChild accepts only a direct child of that parent.
                            profile[0].RemoveChild(logins[i]);
                            break;
                        }
                    }
                    // If no Serial matched, the file is still rewritten with the unchanged XML.
                    CODEC.EncWrite(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial, xmlDoc.OuterXml, WebESecureLink.TokenSerial);
                }
            }
            else
            {
                XmlDocument xmlDoc = new XmlDocument();
                WebESecureLink.GetMaxRowNoInToken(ref xmlDoc, ref WebESecureLink.TokenAccountIndex);
                XmlNodeList logins = xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login");
                XmlNodeList profile = xmlDoc.SelectNodes("Token" + WebESecureLink.TokenSerial);
                for (i = 0; i <= logins.Count - 1; i++)
                {
                    if (le.Serial == logins.Item(i).SelectSingleNode("Serial").InnerText)
                    {
                        profile[0].RemoveChild(logins[i]);
                        break;
                    }
                }
                // The old object is deleted before the new one is created. readAccounts uses the
                // first object with this label it finds, so at most one such object should exist.
                WebESecureLink.ET.DeleteObjectByIndex(WebESecureLink.TokenAccountIndex, false);
               
                WebESecureLink.ET.CreateKey(false, "ERUCES-e-BEW", CODEC.EncryptString(xmlDoc.OuterXml, WebESecureLink.TokenSerial));
            }
        }
        /// <summary>
        /// Returns true when any input on the page has type "password". When the document cannot be
        /// cast to DispHTMLDocument, for example when no HTML page is loaded, it returns false.
        /// </summary>
        bool IsPageContainingPasswordField()
        {
            bool pageContainsPasswordField=false;
            IHTMLDocument iDoc = this.Explorer.Document as IHTMLDocument;
            IHTMLElementCollection iHTMLInputs;
            DispHTMLDocument htmlDoc = iDoc as DispHTMLDocument;
            if (htmlDoc == null)
                return false;
            iHTMLInputs = htmlDoc.getElementsByTagName("Input");
            foreach (IHTMLInputElement iHTMLInput in iHTMLInputs)
            {
                if (iHTMLInput.type != "hidden")
                {
                    if (iHTMLInput.type == "password")
                    {
                        pageContainsPasswordField = true;
                    }
                }
            }
            return pageContainsPasswordField;
        }

        
        /// <summary>
        /// Builds a block page, HTML-encoding the URL, domain and token ID before inserting them.
        /// It writes the page to Meta\custom.htm under the install path, replacing any earlier
        /// file, and navigates there. A non-empty TokenID selects the per-domain message. An empty
        /// one selects the all-sites message, which names IsRestrictAllSitesBy instead.
        /// </summary>
        private void showRestriction(string SiteName, String TokenID)
        {
             object nullNavConst = null;
             string restrictionPage;
            if (TokenID.Length > 0)
            {
                restrictionPage =
                    "<html><head><title>Restricted Page !</title></head><body><h3><font face=verdana>Navigation to the page '<b><font color=gray>" +
                    System.Net.WebUtility.HtmlEncode(SiteName) + "</font></b>' is blocked,<br>because domain '<b><font color=crimson>" +
                    System.Net.WebUtility.HtmlEncode(WebESecureLink.getDomainFromURL(SiteName)) + "'</font></b> is Restricted by <i>WEB-e-SECURE</i>,<br>using E-Token of RegID '<font color=steelblue>" +
                    System.Net.WebUtility.HtmlEncode(TokenID) + "</font>' !</font></h3></body></html>";
            }
            else
            {
                restrictionPage =
                    "<html><head><title>Internet is Blocked !</title></head><body><h3><font face=verdana>Navigation to the page '<b><font color=gray>" +
                    System.Net.WebUtility.HtmlEncode(SiteName) + "</font></b>' is blocked,<br>because  '<b><font color=crimson>Internet Access is restricted </font></b> by <i>WEB-e-SECURE</i>,<br>using E-Token of RegID '<font color=steelblue>" +
                    System.Net.WebUtility.HtmlEncode(WebESecureLink.IsRestrictAllSitesBy) + "</font>' !</font></h3></body></html>";
            }
            System.IO.StreamWriter wrt;
            wrt = new System.IO.StreamWriter(WebESecureLink.webEsecurePath + "\\Meta\\custom.htm", false);
            wrt.Write(restrictionPage);
            wrt.Close();
            this.Explorer.Navigate(WebESecureLink.webEsecurePath + "\\Meta\\custom.htm", ref nullNavConst, ref nullNavConst, ref nullNavConst, ref nullNavConst);
        }

        /// <summary>
        /// Applies the same restriction rules as Toolbar_IE_BeforeNavigate to the loaded URL. Since
        /// there is no Cancel here, a blocked page can only be replaced through showRestriction.
        /// After the check, a page with a password field is either filled from a pending Go to or
        /// offered to the login selector.
        /// </summary>
        private void Toolbar_IE_DocumentComplete(object pDisp, ref object URL)
        {
            // Restricted site Page Block
            if ((WebESecureLink.getDomainFromURL((string)URL).Length > 0))
            {
                
                // In all-sites mode a permitted domain skips every check, including the per-domain
                // list. Otherwise only the token whose serial equals IsRestrictAllSitesBy may
                // continue. It is asked to log in only when it is logged out and
                // SettingsSiteLockTokenAndPassword is on. Any other token, or no token, is
                // blocked.
                if (WebESecureLink.IsRestrictAllSites) // Permision is graneted for few sites only
                {
                    // The domain is lower-cased before lookup, so Example.COM and example.com hit
                    // the same entry.
                    int PermissionSiteListIndex = WebESecureLink.IsPermittedSite(WebESecureLink.getDomainFromURL((string)URL).ToLower());
                    if (PermissionSiteListIndex >= 0) // site found in permitted list
                    {
                        goto EndOfRestrictionCheck;
                    }
                    else // site not found in permitted list
                    {
                        if (WebESecureLink.TokenSerial == WebESecureLink.IsRestrictAllSitesBy) // Current token is able to see the URL
                        {
                            if (!WebESecureLink.IsLoggedIn) // site is not showing , its token is anauthenticated and site is under security management
                            {
                                if (WebESecureLink.SettingsSiteLockTokenAndPassword)
                                {
                                    mdl_frm_TokenLogin = new frm_TokenLogin();
                                    mdl_frm_TokenLogin.ShowDialog();
                                    if (!WebESecureLink.IsLoggedIn)
                                    {
                                        showRestriction((string)URL, "");
                                        return;
                                    }
                                }
                            }
                        }
                        else // site not showing , token is unable to authenticate
                        {
                            showRestriction((string)URL,"");
                            return;
                        }
                    }
                }

                // IsRestrictedSite gives an index into RestrictedDomainsBy, which holds the owning
                // token serial, or a negative value when the domain is not restricted. With
                // SettingsSiteLockTokenAndPassword on, the owner sees the login dialog on every
                // load, even when already logged in, and is blocked if it stays logged out. Any
                // other token is always blocked.
                int SiteRestrictedbyIndex = WebESecureLink.IsRestrictedSite(WebESecureLink.getDomainFromURL((string)URL).ToLower());
                if (SiteRestrictedbyIndex >= 0)
                {
                    if (WebESecureLink.TokenSerial == (string)WebESecureLink.RestrictedDomainsBy[SiteRestrictedbyIndex])
                    {
                        if (WebESecureLink.SettingsSiteLockTokenAndPassword)
                        {                           
                            mdl_frm_TokenLogin = new frm_TokenLogin();
                            mdl_frm_TokenLogin.ShowDialog();
                            if (!WebESecureLink.IsLoggedIn)
                            {
                                showRestriction((string)URL, (string)WebESecureLink.RestrictedDomainsBy[SiteRestrictedbyIndex]);
                                return;
                            }
                        }

                    }
                    else
                    {
                        showRestriction((string)URL, (string)WebESecureLink.RestrictedDomainsBy[SiteRestrictedbyIndex]);
                        return;
                    }

                }
            }
            EndOfRestrictionCheck:
            // End of Restricted site Page Block

            if (IsPageContainingPasswordField())// document contains password field
            {
                // directLogin is cleared first, so only the next password page after Go to is
                // filled. If the loaded domain differs from the profile's Url domain, for example
                // after a redirect to another host, nothing is filled but the flag is still used
                // up.
                if (WebESecureLink.directLogin)
                {
                    WebESecureLink.directLogin = false;
                    WebESecureLink.loginElement le = WebESecureLink.directLE;
                    if (WebESecureLink.getDomainFromURL(this.Explorer.LocationURL) != WebESecureLink.getDomainFromURL(le.siteUrl))
                        return;
                    IHTMLDocument iDoc = (IHTMLDocument)this.Explorer.Document;
                    IHTMLElementCollection iHTMLInputs;
                    DispHTMLDocument htmlDoc = (DispHTMLDocument)iDoc;
                    iHTMLInputs = htmlDoc.getElementsByTagName("Input");
                    // Inputs are matched by their name attribute against the stored field names.
                    // Text, password and submit inputs are handled, and other types are ignored.
                    // The click fires as soon as the matching submit input is reached in document
                    // order.
                    foreach (IHTMLInputElement iHTMLInput in iHTMLInputs)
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
                            else if (iHTMLInput.type == "password")
                            {
                                if (iHTMLInput.name == le.passwordField)
                                {
                                    iHTMLInput.value = le.password;
                                }
                            }
                            else if (iHTMLInput.type == "submit")
                            {
                                if (iHTMLInput.name == le.submitField)
                                {
                                    DispHTMLInputElement button = (DispHTMLInputElement)iHTMLInput;
                                    button.click();
                                }
                            }
                        }
                    }
                }
                else
                { // Do always ask code
                    // Without a pending Go to, ask-on-every-login drops the session. The selector
                    // is then offered only when a token is present and no selector is already
                    // open.
                    if (WebESecureLink.SettingsAskOnEveryLogin)
                    {
                        WebESecureLink.IsLoggedIn = false;
                    }
                    if (WebESecureLink.IsTokenPresent && !isShowingAccounts)
                    {                    
                        checkAccountExists();
                    }
                 }            
            }
        }

        /// <summary>
        /// Counts characters after trimming leading and trailing whitespace, so "  ab " gives 2. A
        /// null argument throws.
        /// </summary>
        public static int GetLength(string s)
        {
            s = s.Trim();
            return s.Length;
        }

        /// <summary>
        /// Appends one profile entry with Go to, Edit and Delete subitems, each carrying the
        /// loginElement in Tag for its click handler. In flat mode the entry goes straight under
        /// mnu_Main. In grouped mode it goes under a per-domain submenu that is created the first
        /// time that domain appears. Token profiles use the User icon in red, and disk profiles use
        /// the WES icon in dark blue.
        /// </summary>
        private void AddMenu(WebESecureLink.loginElement le)
        {
            if (!WebESecureLink.SettingsGroupProfiles)
            {
                // Begin Simple tree build Login Username Menu
                menuItem1 = new ToolStripMenuItem();
                // Using the AddRange to add a group of menu items quickly.
                this.mnu_Main.DropDownItems.AddRange(
                  new ToolStripMenuItem[] { menuItem1 });
                // Initialize menuItem1
                // 
                this.menuItem1.Name = "menuItem1ToolStripMenuItem" + DateTime.Now.Second.ToString();
                this.menuItem1.Size = new System.Drawing.Size(145, 22);
                this.menuItem1.Text = le.accountName; ;
                if (le.IsInToken)
                {
                    menuItem1.Image = Resources.User;
                    this.menuItem1.ForeColor = Color.Red;
                }
                else
                {
                    menuItem1.Image = Resources.WES;
                    this.menuItem1.ForeColor = Color.DarkBlue;
                }
                // The struct is boxed into Tag here, and each click handler unboxes its own copy.
                this.menuItem1.Tag = le;
                // menuItem1 - Add new Submenu
                menuItem2 = new ToolStripMenuItem();
                // Using the AddRange to add a group of menu items quickly.
                this.menuItem1.DropDownItems.AddRange(
                  new ToolStripItem[] { menuItem2 });
                // Initialize menuItem2
                // 
                this.menuItem2.Name = "menuItem1ToolStripMenuItem" + DateTime.Now.Second.ToString();
                this.menuItem2.Size = new System.Drawing.Size(145, 22);
                this.menuItem2.Text = "Go to";
                this.menuItem2.Tag = le;
                this.menuItem2.Image = Resources.GoToBlue;
                this.menuItem2.Click += new System.EventHandler(menuItem2_Click);

                // menuItem1 - Another Submenu
                menuItem3 = new ToolStripMenuItem();

                // Using the AddRange to add a group of menu items quickly.
                this.menuItem1.DropDownItems.AddRange(
                  new ToolStripItem[] { menuItem3 });
                // Initialize menuItem3
                // 
                this.menuItem3.Name = "menuItem1ToolStripMenuItem" + DateTime.Now.Second.ToString();
                this.menuItem3.Size = new System.Drawing.Size(145, 22);
                this.menuItem3.Text = "Edit";
                this.menuItem3.Tag = le;
                this.menuItem3.Image = Resources.Edit;
                this.menuItem3.Click += new System.EventHandler(menuItem3_Click);

                // menuItem1 - Another Submenu
                menuItem4 = new ToolStripMenuItem();

                // Using the AddRange to add a group of menu items quickly.
                this.menuItem1.DropDownItems.AddRange(
                  new ToolStripItem[] { menuItem4 });
                // Initialize menuItem4
                // 
                this.menuItem4.Name = "menuItem1ToolStripMenuItem" + DateTime.Now.Second.ToString();
                this.menuItem4.Size = new System.Drawing.Size(145, 22);
                this.menuItem4.Text = "Delete";
                this.menuItem4.Tag = le;
                this.menuItem4.Image = Resources.Delete;
                this.menuItem4.Click += new System.EventHandler(this.menuItem4_Click);
            }
            else // show accounts grouped in domain wise
            {
                // The first profile of a domain creates that domain's submenu. ArrayList.Contains
                // compares strings exactly, so domains that differ only in case form separate
                // groups.
                if (!arMenuDomains.Contains(le.domainName))
                {
                    arMenuDomains.Add(le.domainName);
                    menuDomain = new ToolStripMenuItem();
                    // Using the AddRange to add a group of menu items quickly.
                    this.mnu_Main.DropDownItems.AddRange(
                      new ToolStripMenuItem[] { menuDomain });
                    // 
                    this.menuDomain.Name = "Domain" + le.domainName;
                    this.menuDomain.Size = new System.Drawing.Size(145, 22);
                    this.menuDomain.Text = le.domainName;
                    menuDomain.Image = Resources.IEexpl;
                    arMenu.Add(menuDomain);
                }

                // Begin Simple tree build Login Username Menu
                menuItem1 = new ToolStripMenuItem();

                // IndexOf finds the domain's position in arMenuDomains, and the same index selects
                // its submenu from arMenu. For example, domains added in the order a.com then
                // b.com map to arMenu[0] and arMenu[1].
                ToolStripMenuItem mndomain = (ToolStripMenuItem)arMenu[arMenuDomains.IndexOf(le.domainName)];

                // Using the AddRange to add a group of menu items quickly.
                mndomain.DropDownItems.AddRange(
                  new ToolStripMenuItem[] { menuItem1 });
                // Initialize menuItem1
                // 
                this.menuItem1.Name = "menuItem1ToolStripMenuItem" + DateTime.Now.Second.ToString();
                this.menuItem1.Size = new System.Drawing.Size(145, 22);
                this.menuItem1.Text = le.accountName; ;
                if (le.IsInToken)
                {
                    menuItem1.Image = Resources.User;
                    this.menuItem1.ForeColor = Color.Red;
                }
                else
                {
                    menuItem1.Image = Resources.WES;
                    this.menuItem1.ForeColor = Color.DarkBlue;
                }
                this.menuItem1.Tag = le;
                // menuItem1 - Add new Submenu
                menuItem2 = new ToolStripMenuItem();
                // Using the AddRange to add a group of menu items quickly.
                this.menuItem1.DropDownItems.AddRange(
                  new ToolStripItem[] { menuItem2 });
                // Initialize menuItem2
                // 
                this.menuItem2.Name = "menuItem1ToolStripMenuItem" + DateTime.Now.Second.ToString();
                this.menuItem2.Size = new System.Drawing.Size(145, 22);
                this.menuItem2.Text = "Go to";
                this.menuItem2.Tag = le;
                this.menuItem2.Image = Resources.GoToBlue;
                this.menuItem2.Click += new System.EventHandler(menuItem2_Click);

                // menuItem1 - Another Submenu
                menuItem3 = new ToolStripMenuItem();

                // Using the AddRange to add a group of menu items quickly.
                this.menuItem1.DropDownItems.AddRange(
                  new ToolStripItem[] { menuItem3 });
                // Initialize menuItem3
                // 
                this.menuItem3.Name = "menuItem1ToolStripMenuItem" + DateTime.Now.Second.ToString();
                this.menuItem3.Size = new System.Drawing.Size(145, 22);
                this.menuItem3.Text = "Edit";
                this.menuItem3.Tag = le;
                this.menuItem3.Image = Resources.Edit;
                this.menuItem3.Click += new System.EventHandler(menuItem3_Click);

                // menuItem1 - Another Submenu
                menuItem4 = new ToolStripMenuItem();

                // Using the AddRange to add a group of menu items quickly.
                this.menuItem1.DropDownItems.AddRange(
                  new ToolStripItem[] { menuItem4 });
                // Initialize menuItem4
                // 
                this.menuItem4.Name = "menuItem1ToolStripMenuItem" + DateTime.Now.Second.ToString();
                this.menuItem4.Size = new System.Drawing.Size(145, 22);
                this.menuItem4.Text = "Delete";
                this.menuItem4.Tag = le;
                this.menuItem4.Image = Resources.Delete;
                this.menuItem4.Click += new System.EventHandler(this.menuItem4_Click);
            }
        }

        /// <summary>
        /// Flags for the form scan in Toolbar_IE_BeforeNavigate. hasPassword is reset at the start
        /// of every scan. hasUserName is only ever set to true.
        /// </summary>
        bool hasPassword = false;
        bool hasUserName = false;
        /// <summary>
        /// Holds the document that was loaded when the last navigation began, which is the page
        /// being left.
        /// </summary>
        IHTMLDocument HDoc;

        /// <summary>
        /// checkAccountExists sets this while the login selector is open, and
        /// Toolbar_IE_DocumentComplete reads it.
        /// </summary>
        bool isShowingAccounts = false;
        
        /// <summary>
        /// Runs before each navigation. It calls IErest, then applies the restriction rules,
        /// setting Cancel and showing the block page to stop a load. It then reads the document
        /// still loaded, the page being left, for filled-in user name and password fields. If a new
        /// domain and user name pair appears and this token has not excluded the URL,
        /// frm_LoginCreator opens and the menu is reloaded.
        /// </summary>
        private void Toolbar_IE_BeforeNavigate(string URL, int Flags, string TargetFrameName, ref object PostData, string Headers, ref bool Cancel)
        {
            WebESecureLink.IErest();
            // Restricted site Page Block
            if ((WebESecureLink.getDomainFromURL(URL).Length > 0))
            {

                if (WebESecureLink.IsRestrictAllSites) // Permision is graneted for few sites only
                {
                    int PermissionSiteListIndex = WebESecureLink.IsPermittedSite(WebESecureLink.getDomainFromURL(URL).ToLower());
                    if (PermissionSiteListIndex >= 0) // site found in permitted list
                    {
                        goto EndOfRestrictionCheck;
                    }
                    else // site not found in permitted list
                    {
                        // Same rules as in Toolbar_IE_DocumentComplete, except that here Cancel
                        // can stop the load before it happens.
                        if (WebESecureLink.TokenSerial == WebESecureLink.IsRestrictAllSitesBy) // Current token is able to see the URL
                        {
                            if (!WebESecureLink.IsLoggedIn) // site is not showing , its token is anauthenticated and site is under security management
                            {
                                if (WebESecureLink.SettingsSiteLockTokenAndPassword)
                                {
                                    mdl_frm_TokenLogin = new frm_TokenLogin();
                                    mdl_frm_TokenLogin.ShowDialog();
                                    if (!WebESecureLink.IsLoggedIn)
                                    {
                                        // Cancel stops the original load, and showRestriction then
                                        // starts a new navigation to the local block page.
                                        Cancel = true;
                                        showRestriction(URL,"");
                                        return;
                                    }
                                }
                            }
                        }
                        else // site not showing , token is unable to authenticate
                        {
                            Cancel = true;
                            showRestriction(URL,"");
                            return;
                        }
                    }
                }

                int SiteRestrictedbyIndex = WebESecureLink.IsRestrictedSite(WebESecureLink.getDomainFromURL(URL).ToLower());
                if (SiteRestrictedbyIndex >= 0)
                {
                    if (WebESecureLink.TokenSerial == (string)WebESecureLink.RestrictedDomainsBy[SiteRestrictedbyIndex])
                    {
                        if (WebESecureLink.SettingsSiteLockTokenAndPassword)
                        {
                            mdl_frm_TokenLogin = new frm_TokenLogin();
                            mdl_frm_TokenLogin.ShowDialog();
                            if (!WebESecureLink.IsLoggedIn)
                            {
                                Cancel = true;
                                showRestriction(URL, (string)WebESecureLink.RestrictedDomainsBy[SiteRestrictedbyIndex]);
                                return;
                            }
                        }

                    }
                    else
                    {
                        Cancel = true;
                        showRestriction(URL, (string)WebESecureLink.RestrictedDomainsBy[SiteRestrictedbyIndex]);
                        return;
                    }

                }
            }
            EndOfRestrictionCheck:
            // End of Restricted site Page Block
            if (WebESecureLink.IsTokenPresent)
            {
                // Without a token no scan happens, so credentials are captured only while a token
                // is inserted.
                hasPassword = false;
                HDoc = this.Explorer.Document as IHTMLDocument;
                IHTMLElementCollection iHTMLInputs;
                DispHTMLDocument htmlDoc = HDoc as DispHTMLDocument;
                if (htmlDoc == null)
                    return;
                iHTMLInputs = htmlDoc.getElementsByTagName("Input");
                String UN = "";
                String PW = "";
                // For each input type only the last matching input's value and name are kept. The
                // scan stops at a submit input once a password field has been seen, so inputs
                // after that point are ignored.
                foreach (IHTMLInputElement iHTMLInput in iHTMLInputs)
                {
                    if (iHTMLInput.type != "hidden")
                    {
                        if (iHTMLInput.type == "text")
                        {
                            hasUserName = true;
                            UN = iHTMLInput.value;
                            UserNameStrFld = iHTMLInput.name;
                        }
                        else if (iHTMLInput.type == "password")
                        {
                            hasPassword = true;
                            PW = iHTMLInput.value;
                            PasswordStrFld = iHTMLInput.name;
                        }
                        else if (iHTMLInput.type == "submit")
                        {
                            SubmitStrFld = iHTMLInput.name;
                            if (hasPassword) // we have username and password
                            {
                                break;
                            }
                        }
                    }
                }
                // A new profile is offered only when both fields were found and both values are
                // non-empty. Because & does not short-circuit, all four operands are evaluated,
                // but each is a plain value.
                if (hasUserName & hasPassword & (UN.Length > 0) & (PW.Length > 0)) 
                {
                    bool IsExists = false;
                    UserNameStr = UN;
                    PasswordStr = PW;
                    // A pair counts as already saved when a profile has the same domain, taken
                    // from its Url and compared with the current location, and the same user name.
                    // For example, "bob" typed again on a host where bob is saved raises no
                    // prompt, but "alice" does.
                    foreach (WebESecureLink.loginElement le in arAccounts)
                    {
                        if ((WebESecureLink.getDomainFromURL(le.siteUrl) == WebESecureLink.getDomainFromURL(this.Explorer.LocationURL)) & (le.userName == UserNameStr))
                        {
                            IsExists = true;
                        }
                    }
                    if (!IsExists)
                    {
                        if (!WebESecureLink.IsCurrenTokenExcludedThisURL(this.Explorer.LocationURL)) // 'This user' is not excluded at profile creation promt
                        {
                            frm_LoginCreator LoginCreator = new frm_LoginCreator();
                            // LocationURL still refers to the page being left, where the
                            // credentials were typed. The user name and password are passed by
                            // ref, so the dialog can replace them.
                            LoginCreator.getURL(this.Explorer.LocationName, this.Explorer.LocationURL, ref UserNameStr, ref PasswordStr, SubmitStrFld, UserNameStrFld, PasswordStrFld);
                            LoginCreator.ShowDialog(); // here we will get the user and password to create the account.
                            readAccounts();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Settings can switch grouping and the other flags. readAccounts reloads settings before
        /// rebuilding the menu, and IErest runs after that.
        /// </summary>
        private void mnu_Settings_Click(object sender, EventArgs e)
        {
            if (WebESecureLink.IsTokenPresent)
            {
                if (WebESecureLink.IsLoggedIn)
                {
                    mdl_frm_Settings = new frm_Settings();
                    mdl_frm_Settings.ShowDialog();
                    readAccounts();
                    WebESecureLink.IErest();
                }
                else
                {
                    mdl_frm_TokenLogin = new frm_TokenLogin();
                    mdl_frm_TokenLogin.ShowDialog();
                    if (WebESecureLink.IsLoggedIn)
                    {
                        mdl_frm_Settings = new frm_Settings();
                        mdl_frm_Settings.ShowDialog();
                        readAccounts();
                        WebESecureLink.IErest();
                    }
                }
            }
            else
            {
                MessageBox.Show("Please insert E-token to use this option !", "E-Token not found !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Opens the token properties dialog, asking for the token login first when there is no
        /// session.
        /// </summary>
        private void mnu_ETokenProperties_Click(object sender, EventArgs e)
        {
            if (WebESecureLink.IsTokenPresent)
            {
                if (WebESecureLink.IsLoggedIn)
                {
                    mdl_frm_MyTokenProperties = new frm_MyTokenProperties();
                    mdl_frm_MyTokenProperties.ShowDialog();
                }
                else
                {
                    mdl_frm_TokenLogin = new frm_TokenLogin();
                    mdl_frm_TokenLogin.ShowDialog();
                    if (WebESecureLink.IsLoggedIn)
                    {
                        mdl_frm_MyTokenProperties = new frm_MyTokenProperties();
                        mdl_frm_MyTokenProperties.ShowDialog();
                    }
                }
            }
            else
            {
                MessageBox.Show("Please insert E-token to use this option !", "E-Token not found !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Opens the change-password dialog under the same token and login checks as the other menu
        /// handlers.
        /// </summary>
        private void mnu_ChangePassword_Click(object sender, EventArgs e)
        {
            if (WebESecureLink.IsTokenPresent)
            {
                if (WebESecureLink.IsLoggedIn)
                {
                    mdl_frm_ChangePassword = new frm_ChangePassword();
                    mdl_frm_ChangePassword.ShowDialog();
                }
                else
                {
                    mdl_frm_TokenLogin = new frm_TokenLogin();
                    mdl_frm_TokenLogin.ShowDialog();
                    if (WebESecureLink.IsLoggedIn)
                    {
                        mdl_frm_ChangePassword = new frm_ChangePassword();
                        mdl_frm_ChangePassword.ShowDialog();
                    }
                }
            }
            else
            {
                MessageBox.Show("Please insert E-token to use this option !", "E-Token not found !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        private void mnu_ManageProfiles_Click(object sender, EventArgs e)
        {
            if (WebESecureLink.IsTokenPresent)
            {
                if (WebESecureLink.IsLoggedIn)
                {
                    mdl_frm_AccountManagement = new frm_AccountManagement();
                    mdl_frm_AccountManagement.ShowDialog();
                    // ShowDialog does not dispose a form when it closes, so this dialog is
                    // disposed explicitly before the menu is rebuilt.
                    mdl_frm_AccountManagement.Dispose();
                    readAccounts();
                }
                else
                {
                    mdl_frm_TokenLogin = new frm_TokenLogin();
                    mdl_frm_TokenLogin.ShowDialog();
                    if (WebESecureLink.IsLoggedIn)
                    {
                        mdl_frm_AccountManagement = new frm_AccountManagement();
                        mdl_frm_AccountManagement.ShowDialog();
                        mdl_frm_AccountManagement.Dispose();
                        readAccounts();
                    }
                }
            }
            else
            {
                MessageBox.Show("Please insert E-token to use this option !", "E-Token not found !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Opens the backup dialog under the same checks. No reload follows, unlike Restore.
        /// </summary>
        private void mnu_BackUp_Click(object sender, EventArgs e)
        {
            if (WebESecureLink.IsTokenPresent)
            {
                if (WebESecureLink.IsLoggedIn)
                {
                    mdl_frm_BackUp = new frm_BackUp();
                    mdl_frm_BackUp.ShowDialog();
                }
                else
                {
                    mdl_frm_TokenLogin = new frm_TokenLogin();
                    mdl_frm_TokenLogin.ShowDialog();
                    if (WebESecureLink.IsLoggedIn)
                    {
                        mdl_frm_BackUp = new frm_BackUp();
                        mdl_frm_BackUp.ShowDialog();
                    }
                }
            }
            else
            {
                MessageBox.Show("Please insert E-token to use this option !", "E-Token not found !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// After the restore dialog, the menu is rebuilt so it matches what storage holds at that
        /// point.
        /// </summary>
        private void mnu_Restore_Click(object sender, EventArgs e)
        {
            if (WebESecureLink.IsTokenPresent)
            {
                if (WebESecureLink.IsLoggedIn)
                {
                    mdl_frm_Restore = new frm_Restore();
                    mdl_frm_Restore.ShowDialog();
                    readAccounts();
                }
                else
                {
                    mdl_frm_TokenLogin = new frm_TokenLogin();
                    mdl_frm_TokenLogin.ShowDialog();
                    if (WebESecureLink.IsLoggedIn)
                    {
                        mdl_frm_Restore = new frm_Restore();
                        mdl_frm_Restore.ShowDialog();
                        readAccounts();
                    }
                }
            }
            else
            {
                MessageBox.Show("Please insert E-token to use this option !", "E-Token not found !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Logging out only clears the flag. The token session opened in TokenInserted and the
        /// profile menu both stay, and the next protected action asks for frm_TokenLogin again.
        /// </summary>
        private void mnu_Logout_Click(object sender, EventArgs e)
        {
            if (WebESecureLink.IsTokenPresent)
            {
                if (WebESecureLink.IsLoggedIn)
                {
                    WebESecureLink.IsLoggedIn = false;
                }
                else
                {
                    MessageBox.Show("You are already logged out !", "Logged out !", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
            else
            {
                MessageBox.Show("Please insert E-token to use this option !", "E-Token not found !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }

        }

        /// <summary>
        /// frm_TokenLogin sets WebESecureLink.IsLoggedIn on success. Every handler checks that flag
        /// after the dialog closes.
        /// </summary>
        private void mnu_Login_Click(object sender, EventArgs e)
        {
            if (WebESecureLink.IsTokenPresent)
            {
                if (WebESecureLink.IsLoggedIn)
                {
                    MessageBox.Show("You are already logged in !", "Logged in !", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                else
                {
                    mdl_frm_TokenLogin = new frm_TokenLogin();
                    mdl_frm_TokenLogin.ShowDialog();
                }
            }
            else
            {
                MessageBox.Show("Please insert E-token to use this option !", "E-Token not found !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Reads &lt;install path&gt;\Config\&lt;serial&gt;.dll and parses it as XML. A missing
        /// file leaves every setting at its earlier value. A parse error or a missing node ends the
        /// work inside the try, so settings already read keep their new values and the rest keep
        /// their old ones.
        /// </summary>
        private void loadSettingsData()
        {
            if (System.IO.File.Exists(WebESecureLink.webEsecurePath + "\\Config\\" + WebESecureLink.TokenSerial + ".dll"))
            {
                XmlDocument xmlDoc = new XmlDocument();
                try
                {
                    xmlDoc.Load(WebESecureLink.webEsecurePath + "\\Config\\" + WebESecureLink.TokenSerial + ".dll");

                    XmlNode tnode = xmlDoc.SelectSingleNode("ToolSettings/SiteLockToken");
                    // The comparison is done in lower case, so "True" and "TRUE" also turn the
                    // setting on.
                    if (tnode.InnerText.ToLower() == "true")
                    {
                        WebESecureLink.SettingsSiteLockTokenAndPassword = true;
                    }
                    else
                    {
                        WebESecureLink.SettingsSiteLockTokenAndPassword = false;
                    }

                    // This node is inverted: "true" sets SettingsAskOnEveryLogin to false, and any
                    // other text sets it to true.
                    tnode = xmlDoc.SelectSingleNode("ToolSettings/AskPassword");
                    if (tnode.InnerText.ToLower() == "true")
                    {
                        WebESecureLink.SettingsAskOnEveryLogin = false;
                    }
                    else
                    {
                        WebESecureLink.SettingsAskOnEveryLogin = true;
                    }

                    // Also inverted: "true" sets SettingsDefaultProfileOnToken to false.
                    tnode = xmlDoc.SelectSingleNode("ToolSettings/DefaultProfiles");
                    if (tnode.InnerText.ToLower() == "true")
                    {
                        WebESecureLink.SettingsDefaultProfileOnToken = false;
                    }
                    else
                    {
                        WebESecureLink.SettingsDefaultProfileOnToken = true;
                    }

                    // Only readAccounts calls this method, so a changed GroupProfiles value takes
                    // effect at the next menu rebuild.
                    tnode = xmlDoc.SelectSingleNode("ToolSettings/GroupProfiles");
                    if (tnode.InnerText.ToLower() == "true")
                    {
                        WebESecureLink.SettingsGroupProfiles = true;
                    }
                    else
                    {
                        WebESecureLink.SettingsGroupProfiles = false;
                    }

                }
                catch { }
            }
        }

        private void Toolbar_IE_NavigateComplete(string URL)
        {
        }

        /// <summary>
        /// Runs the profile repair and then the folder creation, in that order. The same message is
        /// shown whatever those calls did, unless one of them throws.
        /// </summary>
        private void mnu_RepairProfiles_Click(object sender, EventArgs e)
        {
            WebESecureLink.RepairTokenProfile();
            WebESecureLink.createTokenSiteLoginFolders();
            MessageBox.Show("Profiles are Repaired !", "Result : Repair of Profiles ", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
        }

        /// <summary>
        /// Rebuilds the profile menu on request, without waiting for a token change. IErest runs
        /// first here, while TokenInserted calls it after the reload.
        /// </summary>
        private void mnu_Refresh_Click(object sender, EventArgs e)
        {
            WebESecureLink.IErest();
            readAccounts();
        }
    }
}
