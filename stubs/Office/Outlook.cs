// Stand-in for Outlook (Microsoft.Office.Interop.Outlook): the contacts folders read from the
// stand-in's data file (%APPDATA%/Outlook/contacts.xml: <contacts><contact folder="10"
// fullName=".." email1=".." email2=".." email3=".."/></contacts>) when there is one. No mail is sent.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;

namespace Microsoft.Office.Interop.Outlook
{
    [ProgId("Outlook.Application")]
    public class Application
    {
        internal static string ContactsFile => Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Outlook", "contacts.xml");

        public NameSpace GetNamespace(string Type) => new NameSpace();
        public void Quit() { }
    }

    public class NameSpace
    {
        /// <summary>10 is the contacts folder, 30 the suggested contacts; their contacts carry that folder number.</summary>
        public MAPIFolder GetDefaultFolder(int FolderType)
        {
            var contacts = File.Exists(Application.ContactsFile)
                ? XElement.Load(Application.ContactsFile).Elements("contact").Where(c => ((int?)c.Attribute("folder") ?? 10) == FolderType)
                : Enumerable.Empty<XElement>();
            return new MAPIFolder(contacts.Select(c => new ContactItem
            {
                FullName = (string)c.Attribute("fullName") ?? "",
                Email1Address = (string)c.Attribute("email1") ?? "",
                Email2Address = (string)c.Attribute("email2") ?? "",
                Email3Address = (string)c.Attribute("email3") ?? "",
            }).ToList());
        }
    }

    public class MAPIFolder
    {
        internal MAPIFolder(List<ContactItem> items) => Items = new Items(items);
        public Items Items { get; }
    }

    /// <summary>1-based, as in Outlook.</summary>
    public class Items : IEnumerable
    {
        readonly List<ContactItem> _items;
        internal Items(List<ContactItem> items) => _items = items;
        public int Count => _items.Count;
        public object Item(object Index) => _items[Convert.ToInt32(Index) - 1];
        public IEnumerator GetEnumerator() => _items.GetEnumerator();
    }

    public class ContactItem
    {
        public string FullName { get; set; }
        public string Email1Address { get; set; }
        public string Email2Address { get; set; }
        public string Email3Address { get; set; }
    }
}
