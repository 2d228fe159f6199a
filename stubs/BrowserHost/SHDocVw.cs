// Stand-in for the SHDocVw interop library (Internet Explorer's browser object): a plain browser with
// no window that reads a page from a file path or a loopback http address (localhost, 127.0.0.1),
// parses it into an mshtml.HTMLDocument and raises BeforeNavigate (cancellable), NavigateComplete and
// DocumentComplete. Other hosts are not reached: their page reports that it cannot be shown.
using System;
using System.IO;
using System.Net;
using System.Text;

namespace SHDocVw
{
    public delegate void BeforeNavigateEventHandler(string URL, int Flags, string TargetFrameName, ref object PostData, string Headers, ref bool Cancel);
    public delegate void NavigateCompleteEventHandler(string URL);
    public delegate void DocumentCompleteEventHandler(object pDisp, ref object URL);

    public class WebBrowserClass
    {
        public event BeforeNavigateEventHandler BeforeNavigate;
        public event NavigateCompleteEventHandler NavigateComplete;
        public event DocumentCompleteEventHandler DocumentComplete;

        object document;

        public WebBrowserClass()
        {
            LocationURL = "about:blank";
            LocationName = "";
            document = new mshtml.HTMLDocument("", Submit);
        }

        /// <summary>The current page's address.</summary>
        public string LocationURL { get; private set; }

        /// <summary>The current page's title.</summary>
        public string LocationName { get; private set; }

        /// <summary>The current page, an mshtml.HTMLDocument.</summary>
        public object Document { get { return document; } }

        /// <summary>Opens URL here (a new window is not made: the flags only reach BeforeNavigate).
        /// PostData, a byte array, is posted to an http address.</summary>
        public void Navigate(string URL, ref object Flags, ref object TargetFrameName, ref object PostData, ref object Headers)
        {
            Uri uri = ToUri(URL);
            string url = uri.IsFile ? uri.LocalPath : uri.AbsoluteUri;
            bool cancel = false;
            if (BeforeNavigate != null)
                BeforeNavigate(url, Flags == null ? 0 : Convert.ToInt32(Flags), TargetFrameName as string ?? "", ref PostData, Headers as string ?? "", ref cancel);
            if (cancel) return;

            string html;
            try
            {
                if (uri.IsFile)
                    html = File.ReadAllText(uri.LocalPath);
                else if ((uri.Scheme == Uri.UriSchemeHttp || uri.Scheme == Uri.UriSchemeHttps) && uri.IsLoopback)
                    using (WebClient client = new WebClient())
                    {
                        client.Encoding = Encoding.UTF8;
                        if (Headers is string && ((string)Headers).Length > 0)
                            foreach (string h in ((string)Headers).Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries))
                                client.Headers.Add(h);
                        html = PostData is byte[]
                            ? Encoding.UTF8.GetString(client.UploadData(uri, (byte[])PostData))
                            : client.DownloadString(uri);
                    }
                else
                    throw new WebException("Only files and local addresses are opened here.");
            }
            catch (Exception e)
            {
                html = "<html><head><title>Cannot display the webpage</title></head><body>" + WebUtility.HtmlEncode(e.Message) + "</body></html>";
            }
            document = new mshtml.HTMLDocument(html, Submit);
            LocationURL = url;
            LocationName = ((mshtml.HTMLDocument)document).title;
            if (NavigateComplete != null) NavigateComplete(url);
            object completed = url;
            if (DocumentComplete != null) DocumentComplete(this, ref completed);
        }

        static Uri ToUri(string url)
        {
            Uri uri;
            if (url.IndexOf("://", StringComparison.Ordinal) < 0)
                url = url.Replace('\\', Path.DirectorySeparatorChar);
            if (Uri.TryCreate(url, UriKind.Absolute, out uri)) return uri;
            return new Uri(Path.GetFullPath(url));
        }

        /// <summary>A form's submit: its action is taken relative to the current page; a GET form's
        /// values become the query, a POST form's values the posted data.</summary>
        void Submit(string action, string method, byte[] data)
        {
            UriBuilder target = new UriBuilder(new Uri(ToUri(LocationURL), action));
            object flags = null, frame = null, postData = null, headers = null;
            if (method == "POST")
            {
                postData = data;
                headers = "Content-Type: application/x-www-form-urlencoded\r\n";
            }
            else
                target.Query = Encoding.UTF8.GetString(data);
            Uri uri = target.Uri;
            Navigate(uri.IsFile ? uri.LocalPath : uri.AbsoluteUri, ref flags, ref frame, ref postData, ref headers);
        }
    }
}
