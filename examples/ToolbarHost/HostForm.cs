// Example host for the WebESecureBar toolbar: it does the browser's part and no more. It makes the
// browser stand-in (SHDocVw.WebBrowserClass), attaches it to the Toolbar band as the browser does,
// and shows the current page's title and its text and password inputs as boxes to type into, with
// the page's submit buttons. A submit button puts the typed values into the page's inputs and
// clicks its submit input. Start: mono ToolbarHost.exe [address]
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ToolbarHost
{
    public class HostForm : Form
    {
        readonly SHDocVw.WebBrowserClass browser = new SHDocVw.WebBrowserClass();
        readonly TextBox address = new TextBox();
        readonly Label title = new Label();
        readonly TableLayoutPanel page = new TableLayoutPanel();

        public HostForm(string url)
        {
            Text = "Toolbar Host";
            ClientSize = new Size(760, 420);

            Button go = new Button { Text = "Go", Dock = DockStyle.Right, Width = 60 };
            go.Click += delegate { Navigate(address.Text); };
            address.Dock = DockStyle.Fill;
            Panel bar = new Panel { Dock = DockStyle.Top, Height = 24 };
            bar.Controls.Add(address);
            bar.Controls.Add(go);
            AcceptButton = go;

            WebESecureBar.Toolbar band = new WebESecureBar.Toolbar { Dock = DockStyle.Top, Height = 26 };
            title.Dock = DockStyle.Top;
            title.Height = 28;
            title.Font = new Font(Font.FontFamily, 11F, FontStyle.Bold);
            page.Dock = DockStyle.Fill;
            page.ColumnCount = 2;
            page.AutoScroll = true;
            page.Padding = new Padding(8);

            Controls.Add(page);
            Controls.Add(title);
            Controls.Add(band);
            Controls.Add(bar);

            // The page is shown before the band hears that it is complete, as a browser does.
            browser.DocumentComplete += delegate(object pDisp, ref object URL) { ShowPage(); };
            band.AttachExplorer(browser);
            if (!string.IsNullOrEmpty(url))
                Shown += delegate { Navigate(url); };
        }

        void Navigate(string url)
        {
            object flags = null, target = null, postData = null, headers = null;
            browser.Navigate(url.Trim(), ref flags, ref target, ref postData, ref headers);
        }

        // Shows the browser's current page (the toolbar may have moved it on since the event).
        void ShowPage()
        {
            address.Text = browser.LocationURL;
            title.Text = browser.LocationName;
            page.SuspendLayout();
            page.Controls.Clear();
            Dictionary<mshtml.IHTMLInputElement, TextBox> boxes = new Dictionary<mshtml.IHTMLInputElement, TextBox>();
            foreach (mshtml.IHTMLInputElement input in ((mshtml.DispHTMLDocument)browser.Document).getElementsByTagName("input"))
            {
                if (input.type == "text" || input.type == "password")
                {
                    TextBox box = new TextBox { Text = input.value, Width = 240 };
                    if (input.type == "password") box.PasswordChar = '*';
                    page.Controls.Add(new Label { Text = input.name, AutoSize = true, Anchor = AnchorStyles.Left });
                    page.Controls.Add(box);
                    boxes[input] = box;
                }
                else if (input.type == "submit")
                {
                    mshtml.IHTMLInputElement submit = input;
                    Button button = new Button { Text = input.value.Length > 0 ? input.value : "Submit", AutoSize = true };
                    button.Click += delegate
                    {
                        foreach (KeyValuePair<mshtml.IHTMLInputElement, TextBox> b in boxes)
                            b.Key.value = b.Value.Text;
                        ((mshtml.DispHTMLInputElement)submit).click();
                    };
                    page.Controls.Add(new Label());
                    page.Controls.Add(button);
                }
            }
            page.ResumeLayout();
        }

        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.Run(new HostForm(args.Length > 0 ? args[0] : null));
        }
    }
}
