// Stand-in for the e-Token device library (NewTokenDLL.Info). The token is the file token.xml in
// the folder named by the environment variable ETOKEN_DIR (default ~/.etoken); it is inserted
// while that file exists. The file holds the serial, label, password, public memory size and the
// objects, each with a label, a value and whether it is private:
//   <token><serial>..</serial><label>..</label><password>..</password>
//     <publicMemory>32768</publicMemory><object label=".." private="true">..</object></token>
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;

namespace NewTokenDLL
{
    public class Info
    {
        const int Slot = 0;

        // A login lasts for the whole process until Logout or until the token is removed.
        static bool loggedIn;

        static string TokenFile
        {
            get
            {
                string dir = Environment.GetEnvironmentVariable("ETOKEN_DIR");
                if (string.IsNullOrEmpty(dir))
                    dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".etoken");
                return Path.Combine(dir, "token.xml");
            }
        }

        static XmlDocument Load()
        {
            if (!File.Exists(TokenFile))
            {
                loggedIn = false;
                return null;
            }
            XmlDocument doc = new XmlDocument();
            doc.Load(TokenFile);
            return doc;
        }

        static string Field(XmlDocument doc, string name)
        {
            XmlNode node = doc == null ? null : doc.DocumentElement[name];
            return node == null ? "" : node.InnerText;
        }

        // Private objects are seen only after a login.
        static List<XmlElement> Objects(XmlDocument doc, bool isPrivate)
        {
            List<XmlElement> list = new List<XmlElement>();
            if (doc != null && (loggedIn || !isPrivate))
                foreach (XmlElement e in doc.DocumentElement.GetElementsByTagName("object"))
                    if ((e.GetAttribute("private") == "true") == isPrivate)
                        list.Add(e);
            return list;
        }

        static XmlElement ObjectAt(XmlDocument doc, int index, bool isPrivate)
        {
            List<XmlElement> list = Objects(doc, isPrivate);
            return index >= 0 && index < list.Count ? list[index] : null;
        }

        static int Size(string label, string value)
        {
            return Encoding.UTF8.GetByteCount(label) + Encoding.UTF8.GetByteCount(value);
        }

        public void InitToken()
        {
        }

        // The slot of the inserted token, or -1 when there is none.
        public int SelectToken()
        {
            return Load() == null ? -1 : Slot;
        }

        public int InitSession(int slot)
        {
            return GetTokenInfo(slot);
        }

        public int GetTokenInfo(int slot)
        {
            return slot == Slot && Load() != null ? 0 : -1;
        }

        public string Get_Serial()
        {
            return Field(Load(), "serial");
        }

        public string Get_Label()
        {
            return Field(Load(), "label");
        }

        public int Login(string password, int slot)
        {
            XmlDocument doc = Load();
            loggedIn = doc != null && slot == Slot && Field(doc, "password") == password;
            return loggedIn ? 1 : -1;
        }

        public int Logout(int slot)
        {
            loggedIn = false;
            return 0;
        }

        public int SetNewPassword(string oldPassword, string newPassword)
        {
            XmlDocument doc = Load();
            if (doc == null || Field(doc, "password") != oldPassword)
                return -1;
            doc.DocumentElement["password"].InnerText = newPassword;
            doc.Save(TokenFile);
            return 0;
        }

        public int GetPublicObjectCount()
        {
            return Objects(Load(), false).Count;
        }

        public int GetPrivateObjectCount()
        {
            return Objects(Load(), true).Count;
        }

        public string Get_KeyLabelByIndex(int index, bool isPrivate)
        {
            XmlElement e = ObjectAt(Load(), index, isPrivate);
            return e == null ? "" : e.GetAttribute("label");
        }

        public string Get_KeyValueByIndex(int index, bool isPrivate)
        {
            XmlElement e = ObjectAt(Load(), index, isPrivate);
            return e == null ? "" : e.InnerText;
        }

        // Adds an object after the others; a public one must fit in the free public memory.
        public int CreateKey(bool isPrivate, string label, string value)
        {
            XmlDocument doc = Load();
            if (doc == null || (isPrivate && !loggedIn) || (!isPrivate && Size(label, value) > Get_PublicFreeMemory()))
                return -1;
            XmlElement e = doc.CreateElement("object");
            e.SetAttribute("label", label);
            e.SetAttribute("private", isPrivate ? "true" : "false");
            e.InnerText = value;
            doc.DocumentElement.AppendChild(e);
            doc.Save(TokenFile);
            return 0;
        }

        public int DeleteObjectByIndex(int index, bool isPrivate)
        {
            XmlDocument doc = Load();
            XmlElement e = ObjectAt(doc, index, isPrivate);
            if (e == null)
                return -1;
            e.ParentNode.RemoveChild(e);
            doc.Save(TokenFile);
            return 0;
        }

        public int Get_PublicTotalMemory()
        {
            int total;
            int.TryParse(Field(Load(), "publicMemory"), out total);
            return total;
        }

        // The total less the bytes of the public objects' labels and values.
        public int Get_PublicFreeMemory()
        {
            int free = Get_PublicTotalMemory();
            foreach (XmlElement e in Objects(Load(), false))
                free -= Size(e.GetAttribute("label"), e.InnerText);
            return free;
        }
    }
}
