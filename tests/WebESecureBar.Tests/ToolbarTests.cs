/*
 * Drives the toolbar end to end. Each test builds a Bar in a using block, acts through its menu
 * items or the browser, and wraps any step that opens a dialog in Ui.Run, whose timer answers the
 * named forms by reflection on their field names. Ui.Run returns the message-box texts in the
 * order they showed, and several tests compare that list exactly. The tests share the static
 * WebESecureLink settings and files in the system folder, so each one relies on Bar to reset the
 * settings and on WithSystemFile to put those files back.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Xunit;

namespace WebESecureBar.Tests
{
    public class ToolbarTests
    {
        /// <summary>
        /// Answers frm_LoginCreator by naming the profile, checking the store option (rdo_Computer,
        /// rdo_Token or rdo_Never) and clicking Save. Ui.Set casts any control that is not a
        /// TextBox to CheckBox or RadioButton, so store must name one of those.
        /// </summary>
        static void Fill(Form f, string account, string store)
        {
            Ui.Set(f, "txt_Account", account);
            Ui.Set(f, store, true);
            Ui.Click(f, "btn_Save");
        }

        [Fact]
        public void SubmittedLoginIsSavedOnComputerOrTokenOrItsSiteExcluded()
        {
            using (Bar bar = new Bar())
            {
                bar.Navigate("login.html");
                // With no profile saved for this page, the submit is expected to open
                // frm_LoginCreator, and the answer keeps the login on the computer.
                Ui.Run(() => bar.Submit("alice", "wonder99"), ("frm_LoginCreator", f => Fill(f, "Mail", "rdo_Computer")));
                // Navigate runs inside Ui.Run so that any modal form the page now triggers is
                // closed and message boxes get Yes, instead of blocking the test.
                Ui.Run(() => bar.Navigate("login.html"));
                Ui.Run(() => bar.Submit("bob", "builder77"), ("frm_LoginCreator", f => Fill(f, "Mail on token", "rdo_Token")));
                // The welcome page puts the query it got in its title, so this shows that the GET
                // submit carried bob's own entries.
                Assert.Equal("Welcome ?user=bob&password=builder77&login=Log%20in", bar.Browser.LocationName);
                // Menu colours tell the stores apart: dark blue for a profile on the computer, red
                // for one on the token.
                Assert.Equal(Color.DarkBlue, bar.Profile("Mail").ForeColor);
                Assert.Equal(Color.Red, bar.Profile("Mail on token").ForeColor);
                Assert.Equal("alice", ((WebESecureLink.loginElement)bar.Profile("Mail").Tag).userName);
                Ui.Run(() => bar.Navigate("login.html"));
                // Choosing rdo_Never saves no profile, and the test then expects the site to stop
                // offering frm_LoginCreator.
                Ui.Run(() => bar.Submit("carol", "c4r0l999"), ("frm_LoginCreator", f => Fill(f, "Never", "rdo_Never")));
                bool offered = false;
                Ui.Run(() => bar.Navigate("login.html"));
                // If the form still shows, the answer records it and closes it, so the assertion
                // below fails instead of the test hanging.
                Ui.Run(() => bar.Submit("dave", "d4ve9999"), ("frm_LoginCreator", f => { offered = true; f.Close(); }));
                Assert.False(offered);
                Assert.Null(bar.Profile("Never"));
            }
        }

        [Fact]
        public void SavedLoginIsFilledAndSubmitted()
        {
            using (Bar bar = new Bar())
            {
                bar.Save("Mail", "alice", "wonder99", false);
                // Loading a page that has a saved profile is expected to open frm_LoginSelector.
                // Picking Mail from the computer list (lvw_System) fills in and submits the form.
                Ui.Run(() => bar.Navigate("login.html"), ("frm_LoginSelector", f => { Ui.Select(f, "lvw_System", "Mail"); Ui.Click(f, "btn_Save"); }));
                Assert.Equal("Welcome ?user=alice&password=wonder99&login=Log%20in", bar.Browser.LocationName);
                bar.Navigate("elsewhere.html");
                // From another page, the profile's first menu item (index 0) opens its saved site
                // and logs in.
                bar.Profile("Mail").DropDownItems[0].PerformClick();
                Assert.Equal("Welcome ?user=alice&password=wonder99&login=Log%20in", bar.Browser.LocationName);
            }
        }

        [Fact]
        public void SavedLoginIsNotFilledOnAnotherDomain()
        {
            using (Bar bar = new Bar())
            {
                bar.Save("Mail", "alice", "wonder99", false, "welcome.html");
                bar.Profile("Mail").DropDownItems[0].PerformClick();
                // The same server reached by its address counts as another domain. The form must
                // stay unsubmitted, so the title is still Login.
                Ui.Run(() => bar.Navigate(Bar.Url.Replace("localhost", "127.0.0.1") + "login.html"));
                Assert.Equal("Login", bar.Browser.LocationName);
            }
        }

        [Fact]
        public void ProfileIsEditedInItsStore()
        {
            using (Bar bar = new Bar())
            {
                bar.Save("Mail", "alice", "wonder99", false);
                bar.Save("Bank", "bob", "builder77", true);
                // The second menu item (index 1) opens frm_EditAccount, and Save writes the new
                // name and password back to the store the profile came from.
                foreach (string name in new[] { "Mail", "Bank" })
                    Ui.Run(() => bar.Profile(name).DropDownItems[1].PerformClick(), ("frm_EditAccount", f =>
                    {
                        Ui.Set(f, "txt_Account", name + " 2");
                        Ui.Set(f, "txt_Password", "changed1");
                        Ui.Click(f, "btn_Save");
                    }));
                Assert.Null(bar.Profile("Mail"));
                Assert.Equal("changed1", ((WebESecureLink.loginElement)bar.Profile("Mail 2").Tag).password);
                Assert.Equal("changed1", ((WebESecureLink.loginElement)bar.Profile("Bank 2").Tag).password);
                // Bank stays red, so the edit kept the profile on the token rather than moving it
                // to the computer.
                Assert.Equal(Color.Red, bar.Profile("Bank 2").ForeColor);
            }
        }

        [Fact]
        public void ProfileIsDeletedAfterConfirmation()
        {
            using (Bar bar = new Bar())
            {
                bar.Save("Mail", "alice", "wonder99", false);
                bar.Save("Bank", "bob", "builder77", true);
                bar.Save("Shop", "carol", "shopper1", true);
                // The third menu item (index 2) deletes a profile. The only message box is the
                // confirmation, which Ui.Run answers with Yes.
                Assert.Equal(new[] { "Do you want to delete the Profile 'Mail' ?" }, Ui.Run(() => bar.Profile("Mail").DropDownItems[2].PerformClick()));
                // A token profile is deleted through the same item. Shop must survive, so each
                // delete takes only the chosen entry.
                Ui.Run(() => bar.Profile("Bank").DropDownItems[2].PerformClick());
                Assert.Null(bar.Profile("Mail"));
                Assert.Null(bar.Profile("Bank"));
                Assert.NotNull(bar.Profile("Shop"));
            }
        }

        [Fact]
        public void ProfileIsCopiedAndMovedToTheToken()
        {
            using (Bar bar = new Bar())
            {
                bar.Save("Mail", "alice", "wonder99", false);
                bar.Save("Bank", "bob", "builder77", false);
                string[] token = null, computer = null;
                // frm_AccountManagement lists the computer's profiles in lvw_System and the
                // token's in lvw_Token. Copy leaves Mail on the computer, while Move takes Bank
                // off it.
                Ui.Run(() => Ui.Click(bar.Toolbar, "mnu_ManageProfiles"), ("frm_AccountManagement", f =>
                {
                    Ui.Select(f, "lvw_System", "Mail");
                    Ui.Click(f, "btn_Copy");
                    Ui.Select(f, "lvw_System", "Bank");
                    Ui.Click(f, "btn_Move");
                    token = Ui.Items(f, "lvw_Token");
                    computer = Ui.Items(f, "lvw_System");
                    f.Close();
                }));
                Assert.Equal(new[] { "Mail", "Bank" }, token);
                Assert.Equal(new[] { "Mail" }, computer);
                Assert.Equal(Color.Red, bar.Profile("Bank").ForeColor);
            }
        }

        [Fact]
        public void ProfileCopiedToATokenWithNoProfilesIsDeletedFromIt()
        {
            using (Bar bar = new Bar())
            {
                bar.Save("Mail", "alice", "wonder99", false);
                string[] token = null;
                Exception error = null;
                Ui.Run(() => Ui.Click(bar.Toolbar, "mnu_ManageProfiles"), ("frm_AccountManagement", f =>
                {
                    // The answer runs through BeginInvoke on the UI thread, where an exception
                    // would not reach the test. So the exception is kept for the assertion, and
                    // the form is closed either way so that the modal call returns.
                    try
                    {
                        Ui.Select(f, "lvw_System", "Mail");
                        Ui.Click(f, "btn_Copy");
                        // No item has an empty text, so this clears the selection in the computer
                        // list and Delete acts only on the token list.
                        Ui.Select(f, "lvw_System", "");
                        Ui.Select(f, "lvw_Token", "Mail");
                        Ui.Click(f, "btn_Delete");
                        token = Ui.Items(f, "lvw_Token");
                    }
                    catch (Exception e) { error = e; }
                    f.Close();
                }));
                Assert.Null(error);
                Assert.Empty(token);
                // The token's stored data must also lose the profile, not just the list in the
                // form.
                Assert.DoesNotContain("Mail", WebESecureLink.GetTokenLoginDataXML());
            }
        }

        [Fact]
        public void BackUpIsRestoredWithItsPasswordOnly()
        {
            using (Bar bar = new Bar())
            {
                bar.Save("Mail", "alice", "wonder99", false);
                string password = "backup123";
                // Each frm_Password is answered with whatever password holds when the form shows.
                // This lets the restore answer switch it between its two clicks.
                Action<Form> askPassword = f =>
                {
                    Ui.Set(f, "txt_Password", password);
                    Ui.Set(f, "txt_Confirm", password);
                    Ui.Click(f, "btn_OK");
                };
                Assert.Equal(new[] { "BackUp Completed !" }, Ui.Run(() => Ui.Click(bar.Toolbar, "mnu_BackUp"), ("frm_BackUp", f =>
                {
                    Ui.Field<FileDialog>(f, "cdLG").InitialDirectory = bar.Dir;
                    Ui.Click(f, "btn_BackUpWebESecure");
                    f.Close();
                }), ("frm_Password", askPassword)));
                // The backup is named after the registration ID, with the extension .WPB.
                Assert.True(File.Exists(Path.Combine(bar.Dir, Bar.RegID + ".WPB")));
                // Deleting this file under Meta\Data before the restore means the final password
                // check can pass only through the restored data.
                File.Delete(Path.Combine(bar.Dir, "Meta", "Data", Bar.RegID));
                Action<Form> restore = f =>
                {
                    Ui.Field<FileDialog>(f, "cdLG").InitialDirectory = bar.Dir;
                    // The wrong password must give its message first, then the right one
                    // completes. The exact two-message list checks both the outcome and the order.
                    password = "wrongpass";
                    Ui.Click(f, "btn_QRestoreWebESecure");
                    password = "backup123";
                    Ui.Click(f, "btn_QRestoreWebESecure");
                    f.Close();
                };
                Assert.Equal(new[] { "Wrong password given !", "Restoration Completed !" },
                    Ui.Run(() => Ui.Click(bar.Toolbar, "mnu_Restore"), ("frm_Restore", restore), ("frm_Password", askPassword)));
                Assert.Equal("wonder99", ((WebESecureLink.loginElement)bar.Profile("Mail").Tag).password);
            }
        }

        [Fact]
        public void ProfileThatFailsInVerifiedLocalRestoreIsReported()
        {
            using (Bar bar = new Bar())
            {
                // This writes an encrypted backup whose single Login has an Account and nothing
                // else, protected by the password that frm_Password is given below.
                RegToken.CODEC.EncWrite(Path.Combine(bar.Dir, Bar.RegID + ".WPB"), "<WebESecureBackUp><Login><Account>Mail</Account></Login></WebESecureBackUp>", "backup12");
                var messages = Ui.Run(() => Ui.Click(bar.Toolbar, "mnu_Restore"), ("frm_Restore", f =>
                {
                    Ui.Field<FileDialog>(f, "cdLG").InitialDirectory = bar.Dir;
                    Ui.Click(f, "btn_RestoreWebESecure");
                    f.Close();
                }), ("frm_Password", f =>
                {
                    Ui.Set(f, "txt_Password", "backup12");
                    Ui.Click(f, "btn_OK");
                }));
                // That incomplete profile is expected to be reported with the exception's message
                // as the first box, and the restore still completes afterwards.
                Assert.StartsWith("Object reference not set to an instance of an object", messages[0]);
                Assert.Equal(new[] { "Restoration Completed !" }, messages.GetRange(1, messages.Count - 1));
            }
        }

        [Fact]
        public void SavedSettingsAreReadBackByTheToolbar()
        {
            using (Bar bar = new Bar())
            {
                bar.Save("Mail", "alice", "wonder99", false);
                Ui.Run(() => Ui.Click(bar.Toolbar, "mnu_Settings"), ("frm_Settings", f =>
                {
                    Ui.Set(f, "chk_SiteLock", false);
                    Ui.Set(f, "chk_AskEveryLogin", true);
                    Ui.Set(f, "chk_DefaultOnToken", true);
                    Ui.Set(f, "chk_GroupProfiles", true);
                    Ui.Click(f, "btn_Save");
                }));
                Assert.False(WebESecureLink.SettingsSiteLockTokenAndPassword);
                Assert.True(WebESecureLink.SettingsAskOnEveryLogin);
                Assert.True(WebESecureLink.SettingsDefaultProfileOnToken);
                Assert.True(WebESecureLink.SettingsGroupProfiles);
                // With grouping on, the profile's menu item sits under an item named for its
                // site's host, which Bar.Profile looks through.
                Assert.Equal("localhost", ((ToolStripItem)bar.Profile("Mail").OwnerItem).Text);
            }
        }

        [Fact]
        public void RestrictedDomainIsBlockedAndPermittedDomainOpens()
        {
            // This ID differs from Bar.RegID, and it fills the TokenID and TokenRegID elements of
            // the rules.
            const string other = "999999";
            using (Bar bar = new Bar(false))
            {
                // {0} becomes the BlockAll value and {1} the element that lists localhost: Domains
                // in the first case, PDomains in the second.
                string restrictions = "<IE><BlockAll><Value>{0}</Value><TokenID>" + other + "</TokenID></BlockAll><{1}><Serial>0</Serial><NickName>Local</NickName>" +
                    "<DomainName>localhost</DomainName><TokenRegID>" + other + "</TokenRegID></{1}></IE>";
                // With BlockAll false and localhost under Domains, the test expects localhost to
                // show as restricted. A host that only contains localhost is not matched and
                // simply fails to load.
                Bar.WithSystemFile("WINSdx11.dll", path => File.WriteAllText(path, string.Format(restrictions, "false", "Domains")), () =>
                {
                    bar.Navigate("login.html");
                    Assert.Equal("Restricted Page !", bar.Browser.LocationName);
                    bar.Navigate("http://mylocalhost/");
                    Assert.Equal("Cannot display the webpage", bar.Browser.LocationName);
                });
                // With BlockAll true and localhost under PDomains, only localhost opens.
                // localhost.example must stay blocked, so a name that merely begins with localhost
                // does not count as a match.
                Bar.WithSystemFile("WINSdx11.dll", path => File.WriteAllText(path, string.Format(restrictions, "true", "PDomains")), () =>
                {
                    bar.Navigate("login.html");
                    Assert.Equal("Login", bar.Browser.LocationName);
                    bar.Navigate("http://blocked.example/");
                    Assert.Equal("Internet is Blocked !", bar.Browser.LocationName);
                    bar.Navigate("http://localhost.example/");
                    Assert.Equal("Internet is Blocked !", bar.Browser.LocationName);
                });
            }
        }

        [Fact]
        public void UninstallIsRefusedForAnotherToken()
        {
            // mscomide.dll is deleted and msrpjtlk.dll is written only while the action runs. The
            // nested calls put them back inner first.
            using (new Bar())
                Bar.WithSystemFile("mscomide.dll", File.Delete, () =>
                    Bar.WithSystemFile("msrpjtlk.dll", path => RegToken.CODEC.EncWrite(path, "999999", "REGISTRATION_KEY_PLACEHOLDER"), () =>
                    {
                        string path = Environment.GetFolderPath(Environment.SpecialFolder.System) + "\\msrpjtlk.dll";
                        // Record.Exception keeps any exception thrown by Uninstall from failing
                        // the test here; only the message box and the file are checked.
                        var messages = Ui.Run(() => Record.Exception(() => new InstallerClass().Uninstall(new System.Collections.Hashtable())));
                        Assert.Equal(new[] { "Unauthorised Token.\r\n\r\nPlease insert e-Token of Registration ID '999999'" }, messages);
                        // A refused uninstall must leave this file in place.
                        Assert.True(File.Exists(path));
                    }));
        }
    }
}
