// Stand-in for the mshtml interop library (Internet Explorer's document object model): a page parsed
// by a plain tag reader into its title, its forms' actions and its input elements. Clicking a submit
// input hands the form's action and values to the browser that loaded the page.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;

namespace mshtml
{
    public interface IHTMLDocument
    {
    }

    public interface DispHTMLDocument : IHTMLDocument
    {
        IHTMLElementCollection getElementsByTagName(string v);
    }

    public interface IHTMLElementCollection : IEnumerable
    {
    }

    public interface IHTMLInputElement
    {
        string type { get; set; }
        string name { get; set; }
        string value { get; set; }
    }

    public interface DispHTMLInputElement : IHTMLInputElement
    {
        void click();
    }

    /// <summary>A parsed page: its title and its input elements, each knowing its form.</summary>
    public class HTMLDocument : DispHTMLDocument
    {
        static readonly Regex Tag = new Regex(@"<(/?)(\w+)((?:[^>""']|""[^""]*""|'[^']*')*)>", RegexOptions.Singleline);
        static readonly Regex Attr = new Regex(@"([\w-]+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+)))?");
        static readonly Regex TitleText = new Regex(@"<title[^>]*>(.*?)</title>", RegexOptions.Singleline | RegexOptions.IgnoreCase);

        readonly List<object> inputs = new List<object>();
        internal readonly Action<string, string, byte[]> Submit;

        public string title { get; private set; }

        /// <param name="submit">Called with the form's action, method and encoded values when a submit input is clicked.</param>
        public HTMLDocument(string html, Action<string, string, byte[]> submit)
        {
            Submit = submit;
            Match t = TitleText.Match(html);
            title = t.Success ? WebUtility.HtmlDecode(t.Groups[1].Value.Trim()) : "";
            Form form = null;
            foreach (Match m in Tag.Matches(html))
            {
                string name = m.Groups[2].Value.ToLowerInvariant();
                if (name == "form")
                    form = m.Groups[1].Value == "/" ? null : new Form(Attributes(m.Groups[3].Value));
                else if (name == "input" && m.Groups[1].Value == "")
                {
                    Dictionary<string, string> a = Attributes(m.Groups[3].Value);
                    // An input outside any form gets its own empty form here (no action, GET), so
                    // its submit still navigates to the current page, unlike a browser, where a
                    // submit button with no form does nothing.
                    HTMLInputElement input = new HTMLInputElement(this, form ?? new Form(new Dictionary<string, string>()));
                    input.type = a.ContainsKey("type") ? a["type"].ToLowerInvariant() : "text";
                    input.name = a.ContainsKey("name") ? a["name"] : "";
                    input.value = a.ContainsKey("value") ? a["value"] : "";
                    input.Form.Inputs.Add(input);
                    inputs.Add(input);
                }
            }
        }

        static Dictionary<string, string> Attributes(string text)
        {
            Dictionary<string, string> a = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (Match m in Attr.Matches(text))
                a[m.Groups[1].Value] = WebUtility.HtmlDecode(m.Groups[2].Value + m.Groups[3].Value + m.Groups[4].Value);
            return a;
        }

        public IHTMLElementCollection getElementsByTagName(string v)
        {
            // Only "input" yields elements in this stub; any other tag name gives an empty
            // collection, unlike mshtml, which returns every element with that tag.
            return new ElementCollection(v.Equals("input", StringComparison.OrdinalIgnoreCase) ? inputs : new List<object>());
        }

        class ElementCollection : IHTMLElementCollection
        {
            readonly List<object> items;
            public ElementCollection(List<object> items) { this.items = items; }
            public IEnumerator GetEnumerator() { return items.ToArray().GetEnumerator(); }
        }
    }

    internal class Form
    {
        public readonly string Action, Method;
        public readonly List<HTMLInputElement> Inputs = new List<HTMLInputElement>();

        public Form(Dictionary<string, string> attributes)
        {
            Action = attributes.ContainsKey("action") ? attributes["action"] : "";
            Method = attributes.ContainsKey("method") ? attributes["method"].ToUpperInvariant() : "GET";
        }
    }

    public class HTMLInputElement : DispHTMLInputElement
    {
        readonly HTMLDocument document;
        internal readonly Form Form;

        internal HTMLInputElement(HTMLDocument document, Form form)
        {
            this.document = document;
            Form = form;
        }

        public string type { get; set; }
        public string name { get; set; }
        public string value { get; set; }

        /// <summary>A submit input sends its form's named values (and its own) to the form's action.</summary>
        public void click()
        {
            if (type != "submit") return;
            StringBuilder data = new StringBuilder();
            foreach (HTMLInputElement i in Form.Inputs)
            {
                // Every named non-button input is sent, checkboxes and radios even when unchecked
                // and disabled inputs too, unlike a browser, which leaves those out.
                bool button = i.type == "submit" || i.type == "button" || i.type == "reset" || i.type == "image";
                if (i.name.Length == 0 || (button && i != this)) continue;
                if (data.Length > 0) data.Append('&');
                data.Append(Uri.EscapeDataString(i.name)).Append('=').Append(Uri.EscapeDataString(i.value));
            }
            document.Submit(Form.Action, Form.Method, Encoding.UTF8.GetBytes(data.ToString()));
        }
    }
}
