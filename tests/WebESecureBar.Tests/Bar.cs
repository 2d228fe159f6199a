using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace WebESecureBar.Tests
{
    /// <summary>
    /// The toolbar as the browser holds it: a Toolbar attached to a browser, a token (token.xml in a
    /// temp ETOKEN_DIR) seen by the toolbar's timer, and a temp program folder. The test stands
    /// behind the registration check: it sets WebESecureLink.IsLoggedIn itself.
    /// </summary>
    sealed class Bar : IDisposable
    {
        public const string Serial = "1A2B3C4D", RegID = "165266367468", TokenPassword = "secret12";
        public static readonly string Url = LoginSite.Start();
        public readonly string Dir = Path.Combine(Path.GetTempPath(), "wesbar-" + Guid.NewGuid().ToString("N"));
        public readonly SHDocVw.WebBrowserClass Browser = new SHDocVw.WebBrowserClass();
        public readonly Toolbar Toolbar;

        public Bar(bool loggedIn = true)
        {
            Directory.CreateDirectory(Path.Combine(Dir, "Meta"));
            Directory.CreateDirectory(Path.Combine(Dir, "etoken"));
            File.WriteAllText(Path.Combine(Dir, "etoken", "token.xml"), "<token><serial>" + Serial + "</serial><label>Test</label><password>" +
                TokenPassword + "</password><publicMemory>32768</publicMemory></token>");
            Environment.SetEnvironmentVariable("ETOKEN_DIR", Path.Combine(Dir, "etoken"));
            WebESecureLink.IsLoggedIn = false;
            WebESecureLink.SettingsSiteLockTokenAndPassword = true;
            WebESecureLink.SettingsAskOnEveryLogin = WebESecureLink.SettingsDefaultProfileOnToken = WebESecureLink.SettingsGroupProfiles = false;
            WebESecureLink.IsRestrictAllSites = WebESecureLink.directLogin = false;
            foreach (System.Collections.ArrayList list in new[] { WebESecureLink.RestrictedDomains, WebESecureLink.RestrictedDomainsBy,
                WebESecureLink.PermittedDomains, WebESecureLink.PermittedDomainsBy, WebESecureLink.ExcludedDomains })
                list.Clear();
            Toolbar = new Toolbar();
            WebESecureLink.webEsecurePath = Dir;
            Toolbar.AttachExplorer(Browser);
            Call(Toolbar, "tmr_Check_Tick", null, EventArgs.Empty);
            WebESecureLink.IsLoggedIn = loggedIn;
        }

        public void Dispose()
        {
            Toolbar.Dispose();
            WebESecureLink.IsLoggedIn = false;
            Directory.Delete(Dir, true);
        }

        public void Navigate(string url)
        {
            object none = null;
            Browser.Navigate(url.Contains("://") ? url : Url + url, ref none, ref none, ref none, ref none);
        }

        /// <summary>What the user does on the page: types into its inputs and clicks its submit.</summary>
        public void Submit(string user, string password)
        {
            mshtml.IHTMLInputElement submit = null;
            foreach (mshtml.IHTMLInputElement input in ((mshtml.DispHTMLDocument)Browser.Document).getElementsByTagName("input"))
                if (input.type == "text") input.value = user;
                else if (input.type == "password") input.value = password;
                else if (input.type == "submit") submit = input;
            ((mshtml.DispHTMLInputElement)submit).click();
        }

        /// <summary>Keeps a profile in the computer's file or on the token, and the toolbar reloads its menu.</summary>
        public void Save(string account, string user, string password, bool onToken, string page = "login.html")
        {
            WebESecureLink.loginElement le = new WebESecureLink.loginElement
            {
                accountName = account, siteUrl = Url + page, userName = user, password = password,
                userNameField = "user", passwordField = "password", submitField = "login",
            };
            if (onToken) WebESecureLink.saveLoginAccountToToken(le); else WebESecureLink.saveLoginAccount(le);
            Ui.Click(Toolbar, "mnu_Refresh");
        }

        /// <summary>The profile's item in the toolbar menu (grouped or not), or null.</summary>
        public ToolStripMenuItem Profile(string account)
        {
            ToolStripDropDownButton main = Ui.Field<ToolStripDropDownButton>(Toolbar, "mnu_Main");
            return main.DropDownItems.Cast<ToolStripItem>().Skip(4).OfType<ToolStripMenuItem>()
                .SelectMany(i => i.Tag is WebESecureLink.loginElement ? new[] { i } : i.DropDownItems.OfType<ToolStripMenuItem>().ToArray())
                .FirstOrDefault(i => i.Text == account);
        }

        public static object Call(object o, string method, params object[] args)
        {
            return o.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(o, args);
        }

        /// <summary>Writes a system-folder file for the action's time, then puts back what was there.</summary>
        public static void WithSystemFile(string name, Action<string> write, Action action)
        {
            string path = Environment.GetFolderPath(Environment.SpecialFolder.System) + "\\" + name;
            byte[] before = File.Exists(path) ? File.ReadAllBytes(path) : null;
            try
            {
                write(path);
                action();
            }
            finally
            {
                if (before != null) File.WriteAllBytes(path, before);
                else if (File.Exists(path)) File.Delete(path);
            }
        }
    }

    /// <summary>
    /// Answers the dialogs that the code under test opens, from a timer on the UI thread: a message
    /// box gets Yes and its text is kept; a form named in answers is handed to its answer (after it
    /// shows, each time it shows); a file dialog takes the file name it offers; any other modal form is closed.
    /// </summary>
    static class Ui
    {
        static readonly FieldInfo MessageText = typeof(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic)
            .GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);

        public static List<string> Run(Action action, params (string form, Action<Form> answer)[] answers)
        {
            List<string> texts = new List<string>();
            HashSet<Form> seen = new HashSet<Form>();
            System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 50 };
            timer.Tick += delegate
            {
                seen.RemoveWhere(f => !f.Visible);
                foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                {
                    if (!f.Visible || !seen.Add(f)) continue;
                    if (f.GetType().Name == "MessageBoxForm")
                    {
                        texts.Add((string)MessageText.GetValue(f));
                        f.DialogResult = DialogResult.Yes;
                        continue;
                    }
                    Action<Form> answer = answers.Where(a => a.form == f.GetType().Name).Select(a => a.answer).FirstOrDefault();
                    if (answer == null && f.GetType().Name == "DialogForm") answer = g => ((IButtonControl)g.AcceptButton).PerformClick();
                    if (answer != null) f.BeginInvoke((MethodInvoker)delegate { answer(f); });
                    else if (f.Modal) f.Close();
                }
            };
            timer.Start();
            try { action(); }
            finally { timer.Stop(); timer.Dispose(); }
            return texts;
        }

        public static T Field<T>(object o, string name)
        {
            return (T)o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).GetValue(o);
        }

        public static void Click(object o, string name)
        {
            object item = Field<object>(o, name);
            if (item is ToolStripItem) ((ToolStripItem)item).PerformClick(); else ((Button)item).PerformClick();
        }

        public static void Set(Form f, string name, object value)
        {
            Control c = Field<Control>(f, name);
            if (c is TextBox) c.Text = (string)value;
            else if (c is CheckBox) ((CheckBox)c).Checked = (bool)value;
            else ((RadioButton)c).Checked = (bool)value;
        }

        public static void Select(Form f, string list, string text)
        {
            foreach (ListViewItem item in Field<ListView>(f, list).Items) item.Selected = item.Text == text;
        }

        public static string[] Items(Form f, string list)
        {
            return Field<ListView>(f, list).Items.Cast<ListViewItem>().Select(i => i.Text).ToArray();
        }
    }

    /// <summary>A login page on this machine (by the name localhost and by its address): login.html, and any other page answers with the query it got in its title.</summary>
    static class LoginSite
    {
        const string Login = "<html><head><title>Login</title></head><body><form action=\"welcome.html\" method=\"get\">" +
            "<input type=\"text\" name=\"user\"><input type=\"password\" name=\"password\"><input type=\"submit\" name=\"login\" value=\"Log in\"></form></body></html>";

        public static string Start()
        {
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            string url = "http://localhost:" + ((IPEndPoint)free.LocalEndpoint).Port + "/";
            free.Stop();
            HttpListener listener = new HttpListener();
            listener.Prefixes.Add(url);
            listener.Prefixes.Add(url.Replace("localhost", "127.0.0.1"));
            listener.Start();
            new Thread(() =>
            {
                while (true)
                {
                    HttpListenerContext c = listener.GetContext();
                    string html = c.Request.Url.AbsolutePath.EndsWith("login.html") ? Login
                        : "<html><head><title>Welcome " + WebUtility.HtmlEncode(c.Request.Url.Query) + "</title></head></html>";
                    byte[] body = Encoding.UTF8.GetBytes(html);
                    c.Response.OutputStream.Write(body, 0, body.Length);
                    c.Response.Close();
                }
            }) { IsBackground = true }.Start();
            return url;
        }
    }
}
