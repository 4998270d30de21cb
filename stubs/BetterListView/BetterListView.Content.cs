// Part of the stand-in for the list view library that the samples call: saving the content of the
// list (columns, groups, items with their sub-items and child items) and loading it back. The
// formats are the stand-in's own: plain XML (one element per column, group, item and sub-item, the
// properties as attributes) and the same tree written with a BinaryWriter.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;

namespace ComponentOwl.BetterListView {

    public partial class BetterListView {

        private const string ContentRoot = "BetterListViewContent";
        private const string ContentColumn = "Column";
        private const string ContentGroup = "Group";
        private const string ContentItem = "Item";
        private const string ContentSubItem = "SubItem";

        // Start of the binary format, then a version number.
        private static readonly byte[] ContentSignature = Encoding.ASCII.GetBytes("BLVC");
        private const int ContentVersion = 1;

        public void SaveContentXml(XmlWriter writer) {
            writer.WriteStartDocument();
            WriteContentXml(writer, GetContent());
            writer.WriteEndDocument();
            writer.Flush();
        }

        public void SaveContentXml(string fileName) {
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            using (XmlWriter writer = XmlWriter.Create(fileName, settings)) {
                SaveContentXml(writer);
            }
        }

        public void SaveContentBinary(Stream stream) {
            BinaryWriter writer = new BinaryWriter(stream, Encoding.UTF8);
            writer.Write(ContentSignature);
            writer.Write(ContentVersion);
            WriteContentBinary(writer, GetContent());
            writer.Flush();
        }

        public void SaveContentBinary(string fileName) {
            using (FileStream stream = File.Create(fileName)) {
                SaveContentBinary(stream);
            }
        }

        // Replaces the content of the list; data that is not list content throws and leaves the
        // list as it was.
        public void LoadContentXml(XmlReader reader) {
            XmlDocument document = new XmlDocument();
            document.Load(reader);
            XmlElement root = document.DocumentElement;
            if (root == null || root.Name != ContentRoot) {
                throw new InvalidDataException("The data is not Better ListView content: the root element is not '" + ContentRoot + "'.");
            }
            SetContent(ReadContentXml(root));
        }

        public void LoadContentXml(string fileName) {
            XmlReaderSettings settings = new XmlReaderSettings();
            settings.IgnoreWhitespace = true;
            using (XmlReader reader = XmlReader.Create(fileName, settings)) {
                LoadContentXml(reader);
            }
        }

        public void LoadContentBinary(Stream stream) {
            BinaryReader reader = new BinaryReader(stream, Encoding.UTF8);
            byte[] signature = reader.ReadBytes(ContentSignature.Length);
            bool valid = signature.Length == ContentSignature.Length;
            for (int i = 0; valid && i < signature.Length; i++) {
                valid = signature[i] == ContentSignature[i];
            }
            if (!valid) {
                throw new InvalidDataException("The data is not Better ListView content in binary format.");
            }
            reader.ReadInt32();
            SetContent(ReadContentBinary(reader));
        }

        public void LoadContentBinary(string fileName) {
            using (FileStream stream = File.OpenRead(fileName)) {
                LoadContentBinary(stream);
            }
        }

        #region Content tree

        // One saved element: its kind, its properties (name and invariant text) and the elements in it.
        private sealed class ContentNode {
            public readonly string Kind;
            public readonly List<KeyValuePair<string, string>> Properties = new List<KeyValuePair<string, string>>();
            public readonly List<ContentNode> Nodes = new List<ContentNode>();

            public ContentNode(string kind) {
                Kind = kind;
            }

            // Values equal to those of a new element are left out.
            public void Set(string name, object value, object defaultValue) {
                if (Equals(value, defaultValue)) {
                    return;
                }
                string text;
                if (value is Font) {
                    Font font = (Font)value;
                    text = string.Format(CultureInfo.InvariantCulture, "{0}; {1}; {2}; {3}", font.Name, font.Size, font.Style, font.Unit);
                }
                else if (value is Color) {
                    Color color = (Color)value;
                    text = color.IsNamedColor ? color.Name : "#" + color.ToArgb().ToString("X8", CultureInfo.InvariantCulture);
                }
                else {
                    text = Convert.ToString(value, CultureInfo.InvariantCulture);
                }
                Properties.Add(new KeyValuePair<string, string>(name, text));
            }

            public bool Has(string name) {
                return Get(name) != null;
            }

            public string Get(string name) {
                foreach (KeyValuePair<string, string> property in Properties) {
                    if (property.Key == name) {
                        return property.Value;
                    }
                }
                return null;
            }

            // The saved value, or the given one when the property was not saved.
            public T Get<T>(string name, T value) {
                string text = Get(name);
                if (text == null) {
                    return value;
                }
                Type type = typeof(T);
                if (type == typeof(string)) {
                    return (T)(object)text;
                }
                if (type.IsEnum) {
                    return (T)Enum.Parse(type, text);
                }
                if (type == typeof(Font)) {
                    string[] parts = text.Split(';');
                    if (parts.Length != 4) {
                        throw new FormatException("Invalid font: '" + text + "'.");
                    }
                    return (T)(object)new Font(
                        parts[0].Trim(),
                        float.Parse(parts[1], CultureInfo.InvariantCulture),
                        (FontStyle)Enum.Parse(typeof(FontStyle), parts[2]),
                        (GraphicsUnit)Enum.Parse(typeof(GraphicsUnit), parts[3]));
                }
                if (type == typeof(Color)) {
                    return (T)(object)(text.StartsWith("#", StringComparison.Ordinal) ?
                        Color.FromArgb(int.Parse(text.Substring(1), NumberStyles.HexNumber, CultureInfo.InvariantCulture)) :
                        Color.FromName(text));
                }
                return (T)Convert.ChangeType(text, type, CultureInfo.InvariantCulture);
            }
        }

        private ContentNode GetContent() {
            ContentNode root = new ContentNode(ContentRoot);
            BetterListViewColumnHeader newColumn = new BetterListViewColumnHeader();
            foreach (BetterListViewColumnHeader column in Columns) {
                ContentNode node = new ContentNode(ContentColumn);
                node.Set("Text", column.Text, newColumn.Text);
                node.Set("Width", column.Width, newColumn.Width);
                if (!column.Font.Equals(FontColumns)) {
                    node.Set("Font", column.Font, null);
                }
                root.Nodes.Add(node);
            }
            BetterListViewGroup newGroup = new BetterListViewGroup();
            foreach (BetterListViewGroup group in Groups) {
                ContentNode node = new ContentNode(ContentGroup);
                node.Set("Header", group.Header, newGroup.Header);
                node.Set("IsExpanded", group.IsExpanded, newGroup.IsExpanded);
                root.Nodes.Add(node);
            }
            foreach (BetterListViewItem item in Items) {
                root.Nodes.Add(GetItemContent(item));
            }
            return root;
        }

        private ContentNode GetItemContent(BetterListViewItem item) {
            ContentNode node = new ContentNode(ContentItem);
            BetterListViewItem newItem = new BetterListViewItem();
            BetterListViewSubItem newSubItem = new BetterListViewSubItem();
            if (item.ParentItem == null && item.Group != null && ReferenceEquals(item.Group.ListView, this)) {
                node.Set("Group", item.Group.Index, null);
            }
            node.Set("Selectable", item.Selectable, newItem.Selectable);
            node.Set("IsExpanded", item.IsExpanded, newItem.IsExpanded);
            node.Set("AllowShowExpandButton", item.AllowShowExpandButton, newItem.AllowShowExpandButton);
            node.Set("UseItemStyleForSubItems", item.UseItemStyleForSubItems, newItem.UseItemStyleForSubItems);
            foreach (BetterListViewSubItem subItem in item.SubItems) {
                ContentNode subNode = new ContentNode(ContentSubItem);
                subNode.Set("Text", subItem.Text, newSubItem.Text);
                subNode.Set("AlignHorizontal", subItem.AlignHorizontal, newSubItem.AlignHorizontal);
                // Font and colour only when the sub-item has its own (not the item's or the list's).
                if (subItem.Index == 0 || !item.UseItemStyleForSubItems) {
                    Font font = subItem.Font;
                    if (!font.Equals(FontItems)) {
                        subNode.Set("Font", font, null);
                    }
                    if (subItem.ForeColor.ToArgb() != ForeColor.ToArgb()) {
                        subNode.Set("ForeColor", subItem.ForeColor, null);
                    }
                }
                node.Nodes.Add(subNode);
            }
            foreach (BetterListViewItem child in item.ChildItems) {
                node.Nodes.Add(GetItemContent(child));
            }
            return node;
        }

        // Builds every element first, so that content that cannot be read leaves the list unchanged.
        private void SetContent(ContentNode root) {
            List<BetterListViewColumnHeader> newColumns = new List<BetterListViewColumnHeader>();
            List<BetterListViewGroup> newGroups = new List<BetterListViewGroup>();
            List<BetterListViewItem> newItems = new List<BetterListViewItem>();
            List<int> newItemGroups = new List<int>();
            foreach (ContentNode node in root.Nodes) {
                if (node.Kind == ContentColumn) {
                    BetterListViewColumnHeader column = new BetterListViewColumnHeader();
                    column.Text = node.Get("Text", column.Text);
                    column.Width = node.Get("Width", column.Width);
                    if (node.Has("Font")) {
                        column.Font = node.Get<Font>("Font", null);
                    }
                    newColumns.Add(column);
                }
                else if (node.Kind == ContentGroup) {
                    BetterListViewGroup group = new BetterListViewGroup(node.Get("Header", string.Empty));
                    group.IsExpanded = node.Get("IsExpanded", group.IsExpanded);
                    newGroups.Add(group);
                }
                else if (node.Kind == ContentItem) {
                    newItems.Add(CreateItem(node));
                    newItemGroups.Add(node.Get("Group", -1));
                }
            }

            BeginUpdate();
            try {
                Clear();
                Columns.AddRange(newColumns.ToArray());
                Groups.AddRange(newGroups.ToArray());
                Items.AddRange(newItems);
                for (int i = 0; i < newItems.Count; i++) {
                    if (newItemGroups[i] >= 0) {
                        newItems[i].Group = Groups[newItemGroups[i]];
                    }
                }
            }
            finally {
                EndUpdate();
            }
        }

        private static BetterListViewItem CreateItem(ContentNode node) {
            List<ContentNode> subNodes = node.Nodes.FindAll(delegate(ContentNode subNode) { return subNode.Kind == ContentSubItem; });
            string[] texts = new string[subNodes.Count];
            for (int i = 0; i < texts.Length; i++) {
                texts[i] = subNodes[i].Get("Text", string.Empty);
            }
            BetterListViewItem item = new BetterListViewItem(texts);
            item.Selectable = node.Get("Selectable", item.Selectable);
            item.IsExpanded = node.Get("IsExpanded", item.IsExpanded);
            item.AllowShowExpandButton = node.Get("AllowShowExpandButton", item.AllowShowExpandButton);
            item.UseItemStyleForSubItems = node.Get("UseItemStyleForSubItems", item.UseItemStyleForSubItems);
            for (int i = 0; i < subNodes.Count; i++) {
                BetterListViewSubItem subItem = item.SubItems[i];
                subItem.AlignHorizontal = subNodes[i].Get("AlignHorizontal", subItem.AlignHorizontal);
                if (subNodes[i].Has("Font")) {
                    subItem.Font = subNodes[i].Get<Font>("Font", null);
                }
                subItem.ForeColor = subNodes[i].Get("ForeColor", Color.Empty);
            }
            foreach (ContentNode childNode in node.Nodes) {
                if (childNode.Kind == ContentItem) {
                    item.ChildItems.Add(CreateItem(childNode));
                }
            }
            return item;
        }

        #endregion

        #region XML and binary forms of the tree

        private static void WriteContentXml(XmlWriter writer, ContentNode node) {
            writer.WriteStartElement(node.Kind);
            foreach (KeyValuePair<string, string> property in node.Properties) {
                writer.WriteAttributeString(property.Key, property.Value);
            }
            foreach (ContentNode child in node.Nodes) {
                WriteContentXml(writer, child);
            }
            writer.WriteEndElement();
        }

        private static ContentNode ReadContentXml(XmlElement element) {
            ContentNode node = new ContentNode(element.Name);
            foreach (XmlAttribute attribute in element.Attributes) {
                node.Properties.Add(new KeyValuePair<string, string>(attribute.Name, attribute.Value));
            }
            foreach (XmlNode child in element.ChildNodes) {
                if (child is XmlElement) {
                    node.Nodes.Add(ReadContentXml((XmlElement)child));
                }
            }
            return node;
        }

        // A node: kind, property count, name/text pairs, node count, nodes.
        private static void WriteContentBinary(BinaryWriter writer, ContentNode node) {
            writer.Write(node.Kind);
            writer.Write(node.Properties.Count);
            foreach (KeyValuePair<string, string> property in node.Properties) {
                writer.Write(property.Key);
                writer.Write(property.Value);
            }
            writer.Write(node.Nodes.Count);
            foreach (ContentNode child in node.Nodes) {
                WriteContentBinary(writer, child);
            }
        }

        private static ContentNode ReadContentBinary(BinaryReader reader) {
            ContentNode node = new ContentNode(reader.ReadString());
            int propertyCount = reader.ReadInt32();
            for (int i = 0; i < propertyCount; i++) {
                string name = reader.ReadString();
                node.Properties.Add(new KeyValuePair<string, string>(name, reader.ReadString()));
            }
            int nodeCount = reader.ReadInt32();
            for (int i = 0; i < nodeCount; i++) {
                node.Nodes.Add(ReadContentBinary(reader));
            }
            return node;
        }

        #endregion
    }
}
