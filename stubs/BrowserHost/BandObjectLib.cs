// Stand-in for BandObjectLib, the library that lets a user control live as a band (toolbar) inside
// Internet Explorer. Here a host program makes the browser (SHDocVw.WebBrowserClass) and attaches it
// to the band with AttachExplorer, which raises ExplorerAttached and hands on the browser's events.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace BandObjectLib
{
    [Flags]
    public enum BandObjectStyle
    {
        Horizontal = 2,
        ExplorerToolbar = 4,
    }

    /// <summary>Names the band and the kind of bar it is.</summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class BandObjectAttribute : Attribute
    {
        public BandObjectAttribute(string name, BandObjectStyle style)
        {
            Name = name;
            Style = style;
        }

        public string Name { get; private set; }
        public BandObjectStyle Style { get; private set; }
        public string HelpText { get; set; }
    }

    /// <summary>The browser's navigation flags, handed to Navigate.</summary>
    public enum BrowserNavConstants
    {
        navOpenInNewWindow = 1,
    }

    public class ExplorerBarForm : UserControl
    {
        public delegate void IE_BeforeNavigateEventHandler(string URL, int Flags, string TargetFrameName, ref object PostData, string Headers, ref bool Cancel);
        public delegate void IE_NavigateCompleteEventHandler(string URL);
        public delegate void IE_DocumentCompleteEventHandler(object pDisp, ref object URL);

        /// <summary>The browser the band lives in, set by AttachExplorer.</summary>
        public SHDocVw.WebBrowserClass Explorer;

        public Size MinSize { get; set; }
        public string Title { get; set; }

        public event EventHandler ExplorerAttached;
        public event IE_BeforeNavigateEventHandler IE_BeforeNavigate;
        public event IE_NavigateCompleteEventHandler IE_NavigateComplete;
        public event IE_DocumentCompleteEventHandler IE_DocumentComplete;

        /// <summary>Called by the host: the band takes the browser and hears its navigation.</summary>
        public void AttachExplorer(SHDocVw.WebBrowserClass browser)
        {
            Explorer = browser;
            browser.BeforeNavigate += delegate(string URL, int Flags, string TargetFrameName, ref object PostData, string Headers, ref bool Cancel)
            {
                if (IE_BeforeNavigate != null) IE_BeforeNavigate(URL, Flags, TargetFrameName, ref PostData, Headers, ref Cancel);
            };
            browser.NavigateComplete += delegate(string URL)
            {
                if (IE_NavigateComplete != null) IE_NavigateComplete(URL);
            };
            browser.DocumentComplete += delegate(object pDisp, ref object URL)
            {
                if (IE_DocumentComplete != null) IE_DocumentComplete(pDisp, ref URL);
            };
            if (ExplorerAttached != null) ExplorerAttached(this, EventArgs.Empty);
        }
    }
}
