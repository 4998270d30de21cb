/*
 * Checks the samples gallery as a user meets it. The main form is shown and its tree of groups and
 * samples is compared with each sample type's attribute. Every sample is then selected in turn,
 * and the form must show a list view holding the same items as one built from a fresh instance.
 * Last, the link is clicked while a timer collects and closes any modal dialog. Find walks a
 * control tree and is also used by the interaction tests; ItemTexts turns a list view into one
 * comparable string.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ComponentOwl.BetterListView;
using ComponentOwl.BetterListView.Samples.CSharp;
using Xunit;

namespace ComponentOwl.Samples.Tests {
    public class GalleryTests {
        /// <summary>
        /// Depth first and lazy: a matching child is yielded before its own descendants, and a
        /// match is still searched further, so nested matches of T are all returned; a control
        /// without children yields nothing.
        /// </summary>
        internal static IEnumerable<T> Find<T>(Control parent) where T : Control {
            foreach (Control child in parent.Controls) {
                if (child is T)
                    yield return (T) child;
                foreach (T descendant in Find<T>(child))
                    yield return descendant;
            }
        }

        /// <summary>
        /// Joins the item texts with '|' so that two list views compare as one string; for example,
        /// items "a" and "b" give "a|b". A list view without items gives the empty string.
        /// </summary>
        private static string ItemTexts(BetterListView.BetterListView listView) {
            var texts = new List<string>();
            foreach (BetterListViewItem item in listView)
                texts.Add(item.Text);
            return string.Join("|", texts);
        }

        [Fact]
        public void MainFormListsSamplesByGroupAndOpensEachOne() {
            using (var form = new MainForm()) {
                form.Show();
                TreeView tree = Find<TreeView>(form).Single();
                Assert.Equal(new[] { "Overview", "Main features", "Other features", "Use cases" }, tree.Nodes.Cast<TreeNode>().Select(node => node.Text));
                Assert.Same(tree.Nodes[0], tree.SelectedNode);

                // A top-level node whose Tag is a Type is a sample itself, and the group check
                // below then expects the empty string as its group. Any other top-level node is a
                // group whose child nodes are the samples.
                List<TreeNode> sampleNodes = tree.Nodes.Cast<TreeNode>()
                    .SelectMany(node => node.Tag is Type ? new[] { node } : node.Nodes.Cast<TreeNode>()).ToList();
                Assert.Equal(30, sampleNodes.Distinct().Count());

                BetterListView.BetterListView previous = null;
                foreach (TreeNode node in sampleNodes) {
                    var type = (Type) node.Tag;
                    var attribute = (SampleControlAttribute) Attribute.GetCustomAttribute(type, typeof(SampleControlAttribute));
                    Assert.Equal(attribute.Name, node.Text);
                    Assert.Equal(attribute.Group, node.Parent == null ? "" : node.Parent.Text);

                    tree.SelectedNode = node;
                    // Pumps pending window messages so the form reacts to the new selection before
                    // its controls are searched.
                    Application.DoEvents();

                    // A fresh instance tells what the sample builds; the form must show a list view holding the same items.
                    var built = (BetterListView.BetterListView) ((SampleControl) Activator.CreateInstance(type)).Component;
                    List<BetterListView.BetterListView> shown = Find<BetterListView.BetterListView>(form).ToList();
                    Assert.Contains(ItemTexts(built), shown.Select(ItemTexts));
                    // Only the sample named Empty Text may build a list view without items.
                    Assert.True(built.Items.Count > 0 || attribute.Name == "Empty Text", attribute.Name);

                    // The sample it left is hidden: its list view is no longer on the form.
                    if (previous != null)
                        Assert.Null(previous.FindForm());
                    // The first list view found stands for this sample; on the next pass it must
                    // no longer belong to any form.
                    previous = shown.First();
                }

                // Where no browser starts, a click on the link shows the address in a dialog (its message is
                // read from Mono's message box form, then it is closed) and the gallery stays open.
                var messages = new List<string>();
                // The timer is started before the click because a modal dialog runs its own
                // message loop and the click does not return until the dialog is closed. Each
                // tick, every 100 ms, handles all modal forms then open.
                using (var timer = new Timer { Interval = 100 }) {
                    timer.Tick += delegate {
                        // ToList copies the modal forms first, because closing one changes
                        // Application.OpenForms during the loop.
                        foreach (Form dialog in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList()) {
                            // Where the dialog has no such private field, its caption is recorded
                            // instead.
                            FieldInfo message = dialog.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);
                            messages.Add(message != null ? (string) message.GetValue(dialog) : dialog.Text);
                            dialog.Close();
                        }
                    };
                    timer.Start();
                    UserInput.Click(Find<LinkLabel>(form).Single(), new Point(10, 10));
                }
                // Exactly one message is expected, and it must equal the Url of the form's
                // SamplesFormAttribute.
                var samples = (SamplesFormAttribute) Attribute.GetCustomAttribute(typeof(MainForm), typeof(SamplesFormAttribute));
                Assert.Equal(new[] { samples.Url }, messages);
                Assert.True(form.Visible);
            }
        }
    }
}
