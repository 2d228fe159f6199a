/*
 * Restores saved login profiles from password-protected backup files into either the hardware
 * token or the local per-token data file, and shows the token's free memory. Each of the four
 * restore handlers follows the same path. It picks a file, gets a password through frm_Password
 * (read back from the shared WebESecureLink.PasswordGiven), and decrypts and checks the file with
 * RegToken.CODEC.EncReadVerify. It then appends each Login element under the root Token element of
 * the target store and writes the whole store document back. The verified handlers reload the
 * store for every profile and ask verifyProfile about duplicate Account values. The quick handlers
 * load once, append everything with consecutive Serial numbers and write once. A token write
 * deletes the stored object and creates a new encrypted one, then redraws the memory bar.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using System.Xml.XPath;

namespace WebESecureBar
{
    /// <summary>
    /// The dialog holds no profile data of its own; every store, path, slot and serial comes from
    /// the static WebESecureLink members.
    /// </summary>
    public class frm_Restore : Form
    {
        /// <summary>
        /// Disposed in Dispose when set; InitializeComponent never assigns it, so the null check
        /// there is what lets disposal pass.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Button btn_Cancel;
        /// <summary>
        /// All four handlers share this dialog and set Filter and FileName each time, so a previous
        /// choice is never carried into another restore kind.
        /// </summary>
        private System.Windows.Forms.OpenFileDialog cdLG;
        private System.Windows.Forms.Button btn_RestoreWebESecure;
        private System.Windows.Forms.Button btn_RestoreEToken;
        internal System.Windows.Forms.Panel Panel1;
        internal System.Windows.Forms.Panel panel2;
        /// <summary>
        /// Crimson bar placed over PBar1 at the same point; loadFreeMemoryData sets its width to
        /// the used share of token memory, and it starts at width 0.
        /// </summary>
        private PRGB.ProgressBar pBar2;
        private System.Windows.Forms.Label lbl_Memory;
        private System.Windows.Forms.Label lbl_RestoreStatus;
        private System.Windows.Forms.Label lbl_RestoreStatus1;
        private System.Windows.Forms.Button btn_QRestoreEToken;
        private System.Windows.Forms.Button btn_QRestoreWebESecure;
        /// <summary>
        /// Full 350-pixel blue bar standing for total token memory; because pBar2 is added to
        /// Controls earlier, pBar2 sits above it in z-order and covers the used part.
        /// </summary>
        private PRGB.ProgressBar PBar1;

        /// <summary>
        /// Recreated on every restore; its result is not read from the form but from
        /// WebESecureLink.PasswordGiven.
        /// </summary>
        private frm_Password mdl_frm_Password;
        public frm_Restore()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.btn_Cancel = new System.Windows.Forms.Button();
            this.cdLG = new System.Windows.Forms.OpenFileDialog();
            this.btn_RestoreWebESecure = new System.Windows.Forms.Button();
            this.btn_RestoreEToken = new System.Windows.Forms.Button();
            this.Panel1 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.pBar2 = new PRGB.ProgressBar();
            this.lbl_Memory = new System.Windows.Forms.Label();
            this.lbl_RestoreStatus = new System.Windows.Forms.Label();
            this.lbl_RestoreStatus1 = new System.Windows.Forms.Label();
            this.btn_QRestoreEToken = new System.Windows.Forms.Button();
            this.btn_QRestoreWebESecure = new System.Windows.Forms.Button();
            this.PBar1 = new PRGB.ProgressBar();
            this.SuspendLayout();
            // 
            // btn_Cancel
            // 
            this.btn_Cancel.BackColor = System.Drawing.Color.White;
            this.btn_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btn_Cancel.Location = new System.Drawing.Point(311, 372);
            this.btn_Cancel.Name = "btn_Cancel";
            this.btn_Cancel.Size = new System.Drawing.Size(60, 23);
            this.btn_Cancel.TabIndex = 4;
            this.btn_Cancel.Text = "&Close";
            this.btn_Cancel.UseVisualStyleBackColor = false;
            this.btn_Cancel.Click += new System.EventHandler(this.btn_Cancel_Click);
            // 
            // cdLG
            // 
            this.cdLG.FileName = "openFileDialog1";
            // 
            // btn_RestoreWebESecure
            // 
            this.btn_RestoreWebESecure.BackColor = System.Drawing.Color.White;
            this.btn_RestoreWebESecure.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btn_RestoreWebESecure.Location = new System.Drawing.Point(110, 259);
            this.btn_RestoreWebESecure.Name = "btn_RestoreWebESecure";
            this.btn_RestoreWebESecure.Size = new System.Drawing.Size(261, 23);
            this.btn_RestoreWebESecure.TabIndex = 3;
            this.btn_RestoreWebESecure.Text = "&Restore Local Machine Profiles with verification";
            this.btn_RestoreWebESecure.UseVisualStyleBackColor = false;
            this.btn_RestoreWebESecure.Click += new System.EventHandler(this.btn_RestoreWebESecure_Click);
            // 
            // btn_RestoreEToken
            // 
            this.btn_RestoreEToken.BackColor = System.Drawing.Color.White;
            this.btn_RestoreEToken.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btn_RestoreEToken.Location = new System.Drawing.Point(110, 50);
            this.btn_RestoreEToken.Name = "btn_RestoreEToken";
            this.btn_RestoreEToken.Size = new System.Drawing.Size(263, 23);
            this.btn_RestoreEToken.TabIndex = 1;
            this.btn_RestoreEToken.Text = "&Restore E-Token Profiles with verification";
            this.btn_RestoreEToken.UseVisualStyleBackColor = false;
            this.btn_RestoreEToken.Click += new System.EventHandler(this.btn_RestoreEToken_Click);
            // 
            // Panel1
            // 
            this.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.Panel1.ForeColor = System.Drawing.Color.Black;
            this.Panel1.Location = new System.Drawing.Point(-256, 200);
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new System.Drawing.Size(900, 1);
            this.Panel1.TabIndex = 43;
            // 
            // panel2
            // 
            this.panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel2.ForeColor = System.Drawing.Color.Black;
            this.panel2.Location = new System.Drawing.Point(-248, 360);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(900, 1);
            this.panel2.TabIndex = 44;
            // 
            // pBar2
            // 
            this.pBar2.BackColor = System.Drawing.Color.Transparent;
            this.pBar2.BackgroundColor = System.Drawing.Color.Transparent;
            this.pBar2.EndColor = System.Drawing.Color.Crimson;
            this.pBar2.Location = new System.Drawing.Point(21, 161);
            this.pBar2.Name = "pBar2";
            this.pBar2.Size = new System.Drawing.Size(0, 21);
            this.pBar2.StartColor = System.Drawing.Color.Crimson;
            this.pBar2.TabIndex = 46;
            this.pBar2.Value = 100;
            // 
            // lbl_Memory
            // 
            this.lbl_Memory.AutoSize = true;
            this.lbl_Memory.BackColor = System.Drawing.Color.Transparent;
            this.lbl_Memory.Font = new System.Drawing.Font("Verdana", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbl_Memory.ForeColor = System.Drawing.Color.White;
            this.lbl_Memory.Location = new System.Drawing.Point(22, 142);
            this.lbl_Memory.Name = "lbl_Memory";
            this.lbl_Memory.Size = new System.Drawing.Size(167, 13);
            this.lbl_Memory.TabIndex = 47;
            this.lbl_Memory.Text = "Memory Free in E-Token";
            // 
            // lbl_RestoreStatus
            // 
            this.lbl_RestoreStatus.AutoSize = true;
            this.lbl_RestoreStatus.BackColor = System.Drawing.Color.Transparent;
            this.lbl_RestoreStatus.Font = new System.Drawing.Font("Verdana", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbl_RestoreStatus.ForeColor = System.Drawing.Color.White;
            this.lbl_RestoreStatus.Location = new System.Drawing.Point(21, 95);
            this.lbl_RestoreStatus.Name = "lbl_RestoreStatus";
            this.lbl_RestoreStatus.Size = new System.Drawing.Size(0, 13);
            this.lbl_RestoreStatus.TabIndex = 49;
            this.lbl_RestoreStatus.Visible = false;
            // 
            // lbl_RestoreStatus1
            // 
            this.lbl_RestoreStatus1.AutoSize = true;
            this.lbl_RestoreStatus1.BackColor = System.Drawing.Color.Transparent;
            this.lbl_RestoreStatus1.Font = new System.Drawing.Font("Verdana", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbl_RestoreStatus1.ForeColor = System.Drawing.Color.White;
            this.lbl_RestoreStatus1.Location = new System.Drawing.Point(21, 303);
            this.lbl_RestoreStatus1.Name = "lbl_RestoreStatus1";
            this.lbl_RestoreStatus1.Size = new System.Drawing.Size(0, 13);
            this.lbl_RestoreStatus1.TabIndex = 50;
            this.lbl_RestoreStatus1.Visible = false;
            // 
            // btn_QRestoreEToken
            // 
            this.btn_QRestoreEToken.BackColor = System.Drawing.Color.White;
            this.btn_QRestoreEToken.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btn_QRestoreEToken.Location = new System.Drawing.Point(110, 14);
            this.btn_QRestoreEToken.Name = "btn_QRestoreEToken";
            this.btn_QRestoreEToken.Size = new System.Drawing.Size(263, 23);
            this.btn_QRestoreEToken.TabIndex = 0;
            this.btn_QRestoreEToken.Text = "&Quick Restore E-Token Profiles (Append all)";
            this.btn_QRestoreEToken.UseVisualStyleBackColor = false;
            this.btn_QRestoreEToken.Click += new System.EventHandler(this.btn_QRestoreEToken_Click);
            // 
            // btn_QRestoreWebESecure
            // 
            this.btn_QRestoreWebESecure.BackColor = System.Drawing.Color.White;
            this.btn_QRestoreWebESecure.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btn_QRestoreWebESecure.Location = new System.Drawing.Point(110, 219);
            this.btn_QRestoreWebESecure.Name = "btn_QRestoreWebESecure";
            this.btn_QRestoreWebESecure.Size = new System.Drawing.Size(263, 23);
            this.btn_QRestoreWebESecure.TabIndex = 2;
            this.btn_QRestoreWebESecure.Text = "&Quick Restore Local Machine Profiles (Append all)";
            this.btn_QRestoreWebESecure.UseVisualStyleBackColor = false;
            this.btn_QRestoreWebESecure.Click += new System.EventHandler(this.btn_QRestoreWebESecure_Click);
            // 
            // PBar1
            // 
            this.PBar1.BackColor = System.Drawing.Color.Transparent;
            this.PBar1.BackgroundColor = System.Drawing.Color.Transparent;
            this.PBar1.EndColor = System.Drawing.Color.DeepSkyBlue;
            this.PBar1.Location = new System.Drawing.Point(21, 161);
            this.PBar1.Name = "PBar1";
            this.PBar1.Size = new System.Drawing.Size(350, 21);
            this.PBar1.StartColor = System.Drawing.Color.DeepSkyBlue;
            this.PBar1.TabIndex = 52;
            this.PBar1.Value = 100;
            // 
            // frm_Restore
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.SteelBlue;
            this.ClientSize = new System.Drawing.Size(386, 416);
            this.Controls.Add(this.btn_QRestoreWebESecure);
            this.Controls.Add(this.btn_QRestoreEToken);
            this.Controls.Add(this.lbl_RestoreStatus1);
            this.Controls.Add(this.lbl_RestoreStatus);
            this.Controls.Add(this.lbl_Memory);
            this.Controls.Add(this.pBar2);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.Panel1);
            this.Controls.Add(this.btn_RestoreWebESecure);
            this.Controls.Add(this.btn_RestoreEToken);
            this.Controls.Add(this.btn_Cancel);
            this.Controls.Add(this.PBar1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "frm_Restore";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Profile Restore";
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frm_Restore_KeyDown);
            this.Load += new System.EventHandler(this.frm_Restore_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private void btn_Cancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void frm_Restore_Load(object sender, EventArgs e)
        {
            // The background is painted before the memory figures are loaded.
            WebESecureLink.DrawFormBackGround(this, Color.SteelBlue, Color.Black, 0);
            
            loadFreeMemoryData();
        }
        private void loadFreeMemoryData()
        {
            // PBar1 is reset to the full 350 pixels so the 3.5 pixels-per-percent scale below
            // always matches it.
            PBar1.Width = 350;
            // GetTokenInfo for the current slot is called ahead of the memory getters.
            WebESecureLink.ET.GetTokenInfo(WebESecureLink.Slot_No);
            // PerFree is the free share in whole percent, truncated by integer division: 30720 free
            // of 102400 total gives 30.
            int PerFree = (WebESecureLink.ET.Get_PublicFreeMemory() * 100) / WebESecureLink.ET.Get_PublicTotalMemory();
            // Free bytes are shown as whole KB, so 30720 bytes reads "30 KB ( 30% )".
            lbl_Memory.Text = "Memory Free in E-Token : " + Convert.ToString(WebESecureLink.ET.Get_PublicFreeMemory() / 1024) + " KB ( " + PerFree.ToString() + "% )" ;
            // The used share is scaled to PBar1's width: with 30% free, (100 - 30) * 3.5 = 245
            // pixels of crimson.
            pBar2.Width = (int)((100 - PerFree) * 3.5);

        }


        /// <summary>
        /// Returns true when x may be added. It returns false only when some existing Login has the
        /// same Account text and the user answers Yes to skipping it.
        /// </summary>
        private bool verifyProfile(XmlNodeList logins, XmlNode x)
        {
            bool ret = true;
            foreach (XmlNode xt in logins)
            {
                // Matching is exact, case-sensitive text equality on Account; a node without
                // Account throws, which the caller's per-profile handler catches.
                if (x.SelectSingleNode("Account").InnerText == xt.SelectSingleNode("Account").InnerText)
                {
                    // No and Cancel both keep scanning, so a later match answered Yes can still
                    // skip the profile; if every match is declined, the result is true and a
                    // duplicate is appended.
                    if (MessageBox.Show("Profile '" + x.SelectSingleNode("Account").InnerText + "' already exists ! Skip restoring this profile ? ", "Skip existing Profile restore ?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        ret = false;
                        break;
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Verified token restore: it rereads the token store and runs the duplicate check once per
        /// profile, then rewrites the token after each accepted profile.
        /// </summary>
        private void btn_RestoreEToken_Click(object sender, EventArgs e)
        {
            cdLG.Filter = "E-Token Profile BackUp File|*.TPB|All Files|*.*";
            // The suggested file name is the current token serial with the .TPB backup extension.
            cdLG.FileName = WebESecureLink.TokenSerial + ".TPB";
            if (cdLG.ShowDialog() != DialogResult.Cancel)
            {
                XmlDocument xd1 = new XmlDocument();
                mdl_frm_Password = new frm_Password();
                // Cleared before the dialog so a password from an earlier prompt cannot be reused
                // if this one is closed without input.
                WebESecureLink.PasswordGiven = "";
                mdl_frm_Password.GetPassword(false);
                mdl_frm_Password.ShowDialog();

                // Fewer than 8 characters after trimming, including an empty or dismissed prompt,
                // ends the restore silently.
                if (WebESecureLink.PasswordGiven.Trim().Length < 8)
                {
                    return;
                }
                bool verified = false;
                // verified is set by EncReadVerify; when it stays false the else branch reports a
                // wrong password and s is not parsed.
                string s = RegToken.CODEC.EncReadVerify(cdLG.FileName, WebESecureLink.PasswordGiven.Trim(), ref verified);


                if (verified)
                {
                    XmlNodeList backupLogins; 
                    try
                    {
                        xd1.LoadXml(s);
                        // Only Login children of a TokenBackUp root count; a file decrypted with
                        // another root yields zero nodes and the wrong-file message.
                        backupLogins = xd1.SelectNodes("TokenBackUp" + "/Login");
                        if (backupLogins.Count > 0)
                        {
                            lbl_RestoreStatus.Visible = true;
                            int Cntr = 1;
                            foreach (XmlNode x in backupLogins)
                            {
                                try
                                {
                                    lbl_RestoreStatus.Text = "Restoring " + Cntr.ToString() + " of " + backupLogins.Count.ToString();
                                    // Lets the status label repaint, since the whole loop runs on
                                    // the UI thread.
                                    Application.DoEvents();
                                    WebESecureLink.ET.GetTokenInfo(WebESecureLink.Slot_No);
                                    XmlDocument xd = new XmlDocument();
                                    int tokenIndex = 0;
                                    // Loads the token's current store into xd and sets tokenIndex to
                                    // the object index it came from. It is called again for every
                                    // profile, after the previous profile's write.
                                    int MaxRowNo = WebESecureLink.GetMaxRowNoInToken(ref xd, ref tokenIndex);

                                    XmlNodeList rootNodes = xd.SelectNodes("Token" + WebESecureLink.TokenSerial + "");
                                    if (verifyProfile(xd.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login"), x))
                                    {
                                        // The restored profile's Serial is overwritten with
                                        // MaxRowNo in the backup node itself; a profile without a
                                        // Serial element throws and is reported by the catch
                                        // below.
                                        x.SelectSingleNode("Serial").InnerText = MaxRowNo.ToString();
                                        // Appends the profile as the last child of the root Token
                                        // element by re-parsing the root's full inner XML together
                                        // with the new fragment.
                                        rootNodes[0].InnerXml = rootNodes[0].InnerXml + x.OuterXml; 
                                        Application.DoEvents();
                                        // The object at tokenIndex is deleted and then recreated from
                                        // the whole updated document, encrypted with the token
                                        // serial, so the token always holds one store object.
                                        WebESecureLink.ET.DeleteObjectByIndex(tokenIndex, false);
                                        Application.DoEvents();
                                        WebESecureLink.ET.CreateKey(false, "ERUCES-e-BEW", RegToken.CODEC.EncryptString(xd.OuterXml, WebESecureLink.TokenSerial));
                                        Application.DoEvents();
                                        // Redraws the free-memory bar after each write.
                                        loadFreeMemoryData();
                                        Application.DoEvents();
                                    }
                                    Cntr++;
                                }
                                catch (Exception ex)
                                {
                                    // The error is shown and the loop moves on to the next
                                    // profile.
                                    MessageBox.Show(ex.Message);
                                }
                            }
                            // Reported after the loop even when profiles were skipped or failed.
                            MessageBox.Show("Restoration Completed !", "Succeeded", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            lbl_RestoreStatus.Text = "";
                        }
                        else
                        {
                            MessageBox.Show("Selected file is not a BackUp file of E-Token Login !", "Wrong File Selected !", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                    catch
                    {
                        // Any exception outside the per-profile handler, such as malformed XML in
                        // s, ends up here with the same wrong-file message.
                        MessageBox.Show("Selected file is not a BackUp file of E-Token Login !", "Wrong File Selected !", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                else
                {
                    MessageBox.Show("Wrong password given !", "Invalid password", MessageBoxButtons.OK, MessageBoxIcon.Question);
                }
            }
        }

        /// <summary>
        /// Verified local restore: profiles go into the encrypted file
        /// webEsecurePath\Meta\Data\&lt;serial&gt; instead of the token. The file is reread and
        /// rewritten once per accepted profile.
        /// </summary>
        private void btn_RestoreWebESecure_Click(object sender, EventArgs e)
        {
            cdLG.Filter = "Local Machine Profile BackUp File|*.WPB|All Files|*.*";
            // The suggested file name is the current token serial with the .WPB extension.
            cdLG.FileName = WebESecureLink.TokenSerial + ".WPB";
            if (cdLG.ShowDialog() != DialogResult.Cancel)
            {
                XmlDocument xd1 = new XmlDocument();

                mdl_frm_Password = new frm_Password();
                WebESecureLink.PasswordGiven = "";
                mdl_frm_Password.GetPassword(false);
                mdl_frm_Password.ShowDialog();

                if (WebESecureLink.PasswordGiven.Trim().Length < 8)
                {
                    return;
                }
                bool verified = false;
                string s = RegToken.CODEC.EncReadVerify(cdLG.FileName, WebESecureLink.PasswordGiven.Trim(), ref verified);
                if (verified)
                {

                    XmlNodeList backupLogins;
                    try
                    {
                        xd1.LoadXml(s);
                        // Only Login children of a WebESecureBackUp root are restored, so a token
                        // backup file gives the wrong-file message here.
                        backupLogins = xd1.SelectNodes("WebESecureBackUp" + "/Login");
                        if (backupLogins.Count > 0)
                        {
                            lbl_RestoreStatus1.Visible = true;
                            int Cntr = 1;
                            foreach (XmlNode x in backupLogins)
                            {
                                try
                                {
                                    lbl_RestoreStatus1.Text = "Restoring " + Cntr.ToString() + " of " + backupLogins.Count.ToString();
                                    Application.DoEvents();
                                    WebESecureLink.ET.GetTokenInfo(WebESecureLink.Slot_No);
                                    // The Serial number for the next profile comes from
                                    // GetMaxRowNo rather than from the token store, and no tokenIndex
                                    // is needed because nothing is deleted.
                                    int MaxRowNo = WebESecureLink.GetMaxRowNo();
                                    // Runs before the data file is read from
                                    // webEsecurePath\Meta\Data.
                                    WebESecureLink.createTokenSiteLoginFolders();

                                    XmlDocument xd = new XmlDocument();
                                    // The data file is decrypted with the token serial as key; a
                                    // failure here is shown by the per-profile catch, and that
                                    // profile is left out.
                                    xd.LoadXml(RegToken.CODEC.EncRead(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial, WebESecureLink.TokenSerial));
                                    XmlNodeList rootNodes = xd.SelectNodes("Token" + WebESecureLink.TokenSerial + "");


                                    if (verifyProfile(xd.SelectNodes("Token" + WebESecureLink.TokenSerial + "/Login"), x))
                                    {
                                        x.SelectSingleNode("Serial").InnerText = MaxRowNo.ToString();
                                        rootNodes[0].InnerXml = rootNodes[0].InnerXml + x.OuterXml;
                                        Application.DoEvents();
                                        // The whole updated document is written back under the
                                        // same path and key each time a profile is accepted.
                                        RegToken.CODEC.EncWrite(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial, xd.OuterXml, WebESecureLink.TokenSerial);
                                        Application.DoEvents();
                                    }
                                    // A per-profile exception is shown by the catch below, and
                                    // Cntr is not advanced for that profile.
                                    Cntr++;
                                }
                                catch (Exception ex)
                                {
                                    MessageBox.Show(ex.Message);
                                }
                            }
                            MessageBox.Show("Restoration Completed !", "Succeeded", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            lbl_RestoreStatus1.Text = "";
                        }
                        else
                        {
                            MessageBox.Show("Selected file is not a BackUp file of WEBeSECURE Login !", "Wrong File Selected !", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                    catch
                    {
                        MessageBox.Show("Selected file is not a BackUp file of WEBeSECURE Login !", "Wrong File Selected !", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                else
                {
                    MessageBox.Show("Wrong password given !", "Invalid password", MessageBoxButtons.OK, MessageBoxIcon.Question);
                }

            }
        }



        /// <summary>
        /// Escape closes the dialog, the same as the Close button.
        /// </summary>
        private void frm_Restore_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
        }

        /// <summary>
        /// Quick token restore: it reads the token store once, appends every profile with no
        /// duplicate check, and performs a single delete-and-create write.
        /// </summary>
        private void btn_QRestoreEToken_Click(object sender, EventArgs e)
        {
            cdLG.Filter = "E-Token Profile BackUp File|*.TPB|All Files|*.*";
            cdLG.FileName = WebESecureLink.TokenSerial + ".TPB";
            if (cdLG.ShowDialog() != DialogResult.Cancel)
            {
                XmlDocument xd1 = new XmlDocument();


                mdl_frm_Password = new frm_Password();
                WebESecureLink.PasswordGiven = "";
                mdl_frm_Password.GetPassword(false);
                mdl_frm_Password.ShowDialog();

                if (WebESecureLink.PasswordGiven.Trim().Length < 8)
                {
                    return;
                }
                bool verified = false;
                string s = RegToken.CODEC.EncReadVerify(cdLG.FileName, WebESecureLink.PasswordGiven.Trim(), ref verified);



                if (verified)
                {
                    XmlNodeList backupLogins;
                    try
                    {
                        xd1.LoadXml(s);
                        backupLogins = xd1.SelectNodes("TokenBackUp" + "/Login");
                        if (backupLogins.Count > 0)
                        {
                            // The progress label shows a total count instead of a per-profile
                            // counter.
                            lbl_RestoreStatus.Visible = true;

                            int tokenIndex = 0;
                            lbl_RestoreStatus.Text = "Restoring " + backupLogins.Count.ToString() + " Profiles";
                            Application.DoEvents();

                            WebESecureLink.ET.GetTokenInfo(WebESecureLink.Slot_No);
                            int MaxRowNo;

                            XmlDocument xd = new XmlDocument();
                            // Read once, so tokenIndex and the starting MaxRowNo apply to the entire
                            // batch.
                            MaxRowNo = WebESecureLink.GetMaxRowNoInToken(ref xd, ref tokenIndex);
                            XmlNodeList rootNodes = xd.SelectNodes("Token" + WebESecureLink.TokenSerial + "");


                            foreach (XmlNode x in backupLogins)
                            {
                                try
                                {
                                    // Serials are consecutive from the starting MaxRowNo: with 5
                                    // and three profiles they become 5, 6 and 7.
                                    x.SelectSingleNode("Serial").InnerText = MaxRowNo.ToString();
                                    rootNodes[0].InnerXml = rootNodes[0].InnerXml + x.OuterXml; 
                                    // Only advanced after a successful append, so a profile that
                                    // throws (its error is shown) leaves no gap in the numbering.
                                    MaxRowNo++;
                                }
                                catch (Exception ex)
                                {
                                    MessageBox.Show(ex.Message);
                                }
                            }
                            Application.DoEvents();
                            // One delete and one create replace the store object with the document
                            // holding all appended profiles.
                            WebESecureLink.ET.DeleteObjectByIndex(tokenIndex, false);
                            WebESecureLink.ET.CreateKey(false, "ERUCES-e-BEW", RegToken.CODEC.EncryptString(xd.OuterXml, WebESecureLink.TokenSerial));
                            // Memory figures are refreshed once, after the single write.
                            loadFreeMemoryData();
                            MessageBox.Show("Restoration Completed !", "Succeeded", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            lbl_RestoreStatus.Text = "";
                        }
                        else
                        {
                            MessageBox.Show("Selected file is not a BackUp file of E-Token Login !", "Wrong File Selected !", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                    catch
                    {
                        MessageBox.Show("Selected file is not a BackUp file of E-Token Login !", "Wrong File Selected !", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                else
                {
                    MessageBox.Show("Wrong password given !", "Invalid password", MessageBoxButtons.OK, MessageBoxIcon.Question);
                }
            }
        }

        /// <summary>
        /// Quick local restore: it reads the local data file once, appends every backup profile
        /// without checking for duplicates, and writes the file once.
        /// </summary>
        private void btn_QRestoreWebESecure_Click(object sender, EventArgs e)
        {
            cdLG.Filter = "Local Machine Profile BackUp File|*.WPB|All Files|*.*";
            cdLG.FileName = WebESecureLink.TokenSerial + ".WPB";
            if (cdLG.ShowDialog() != DialogResult.Cancel)
            {
                XmlDocument xd1 = new XmlDocument();
                mdl_frm_Password = new frm_Password();
                WebESecureLink.PasswordGiven = "";
                mdl_frm_Password.GetPassword(false);
                mdl_frm_Password.ShowDialog();

                if (WebESecureLink.PasswordGiven.Trim().Length < 8)
                {
                    return;
                }
                bool verified = false;
                string s = RegToken.CODEC.EncReadVerify(cdLG.FileName, WebESecureLink.PasswordGiven.Trim(), ref verified);

                if (verified)
                {

                    XmlNodeList backupLogins;
                    try
                    {
                        xd1.LoadXml(s);
                        backupLogins = xd1.SelectNodes("WebESecureBackUp" + "/Login");
                        if (backupLogins.Count > 0)
                        {
                            lbl_RestoreStatus1.Visible = true;
                            lbl_RestoreStatus1.Text = "Restoring " + backupLogins.Count.ToString() + " Profiles";
                            Application.DoEvents();

                            WebESecureLink.ET.GetTokenInfo(WebESecureLink.Slot_No);
                            // Starting Serial for the batch; each appended profile takes the next
                            // number.
                            int MaxRowNo = WebESecureLink.GetMaxRowNo();
                            WebESecureLink.createTokenSiteLoginFolders();

                            XmlDocument xd = new XmlDocument();
                            // A failure to read or parse the data file is caught by the outer
                            // handler and reported as a wrong backup file.
                            xd.LoadXml(RegToken.CODEC.EncRead(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial, WebESecureLink.TokenSerial));

                            XmlNodeList rootNodes = xd.SelectNodes("Token" + WebESecureLink.TokenSerial + "");
                            foreach (XmlNode x in backupLogins)
                            {
                                try
                                {
                                    // A profile lacking a Serial element throws, is skipped
                                    // with its error shown, and does not consume a number.
                                    x.SelectSingleNode("Serial").InnerText = MaxRowNo.ToString();
                                    rootNodes[0].InnerXml = rootNodes[0].InnerXml + x.OuterXml;
                                    MaxRowNo++;
                                }
                                catch (Exception ex)
                                {
                                    MessageBox.Show(ex.Message);
                                }
                            }
                            Application.DoEvents();
                            // A single encrypted write stores all appended profiles together.
                            RegToken.CODEC.EncWrite(WebESecureLink.webEsecurePath + "\\Meta\\Data\\" + WebESecureLink.TokenSerial, xd.OuterXml, WebESecureLink.TokenSerial);
                            Application.DoEvents();
                            MessageBox.Show("Restoration Completed !", "Succeeded", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            lbl_RestoreStatus1.Text = "";
                        }
                        else
                        {
                            MessageBox.Show("Selected file is not a BackUp file of WEBeSECURE Login !", "Wrong File Selected !", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                    catch
                    {
                        MessageBox.Show("Selected file is not a BackUp file of WEBeSECURE Login !", "Wrong File Selected !", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                else
                {
                    MessageBox.Show("Wrong password given !", "Invalid password", MessageBoxButtons.OK, MessageBoxIcon.Question);
                }

            }
        }
    }
}
