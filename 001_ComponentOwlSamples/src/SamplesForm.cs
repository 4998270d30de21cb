/*
 * Builds the samples window from attributes it finds by reflection. The constructor lays out the
 * tree, hint, content and options areas and the link. FillSamples adds one tree node per tagged
 * sample type, and selecting a node with a Type tag calls ShowSample. Each sample is created the
 * first time it is shown and then cached per type, so it keeps its state when the user switches
 * away and back. ShowSample tells the previous sample it is hidden before moving in the new
 * sample's controls, then tells the new one it is displayed.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ComponentOwl.Samples {
    /// <summary>
    /// The samples window. It reads its own <see cref="SamplesFormAttribute"/>, lists the sample controls of its
    /// own assembly by group (the empty group first), and shows the chosen sample's content, options and hint.
    /// </summary>
    public class SamplesForm : Form {
        private readonly TreeView treeViewSamples;
        private readonly Label labelHint;
        private readonly Panel panelContent;
        private readonly Panel panelOptions;
        private readonly Dictionary<Type, SampleControl> createdSamples = new Dictionary<Type, SampleControl>();
        private SampleControl currentSample;

        public SamplesForm() {
            // The attribute is declared with Inherited = false, so it must sit on the concrete
            // form type itself. If it is absent, the result is null and the next line throws.
            SamplesFormAttribute attribute = (SamplesFormAttribute) Attribute.GetCustomAttribute(GetType(), typeof(SamplesFormAttribute));

            Text = attribute.Title + " Samples (" + attribute.Language + ")";
            ClientSize = new Size(960, 640);
            StartPosition = FormStartPosition.CenterScreen;

            treeViewSamples = new TreeView { Dock = DockStyle.Left, Width = 220, HideSelection = false };
            labelHint = new Label { Dock = DockStyle.Top, Height = 40, Padding = new Padding(8), Font = WinFormsUtils.CreateFont(FontStyle.Bold) };
            panelContent = new Panel { Dock = DockStyle.Fill, Padding = new Padding(8) };
            panelOptions = new Panel { Dock = DockStyle.Right, Padding = new Padding(8), Visible = false };
            LinkLabel linkLabel = new LinkLabel { Dock = DockStyle.Bottom, Height = 28, Text = attribute.LinkCaption };
            linkLabel.LinkClicked += (sender, e) => {
                try { Process.Start(attribute.Url); }
                // Where no browser can be started, the address is shown instead.
                catch (Win32Exception) { MessageBox.Show(this, attribute.Url, attribute.LinkCaption); }
            };

            // Docking is laid out from the last added control to the first, so the tree view takes
            // the full height on the left. The link then spans the bottom, the hint the top, and
            // the options the right, and the content panel fills what remains.
            Controls.Add(panelContent);
            Controls.Add(panelOptions);
            Controls.Add(labelHint);
            Controls.Add(linkLabel);
            Controls.Add(treeViewSamples);

            FillSamples();
            treeViewSamples.AfterSelect += (sender, e) => {
                // Group nodes carry no Tag, so selecting a group heading shows nothing.
                if (e.Node.Tag is Type)
                    ShowSample((Type) e.Node.Tag);
            };
        }

        private void FillSamples() {
            // The types come only from the form's own assembly. They must be concrete
            // SampleControl types, and any without a SampleControlAttribute are dropped; because
            // the attribute is not inherited, a subclass of a tagged sample needs its own.
            var samples = GetType().Assembly.GetTypes()
                .Where(type => typeof(SampleControl).IsAssignableFrom(type) && !type.IsAbstract)
                .Select(type => new { Type = type, Attribute = (SampleControlAttribute) Attribute.GetCustomAttribute(type, typeof(SampleControlAttribute)) })
                .Where(sample => sample.Attribute != null);

            TreeNode defaultNode = null;
            // Under ordinal ordering the empty string sorts before any other group name. The empty
            // group's samples are therefore added first, straight under the root rather than under
            // a heading.
            foreach (var group in samples.GroupBy(sample => sample.Attribute.Group).OrderBy(group => group.Key, StringComparer.Ordinal)) {
                TreeNodeCollection nodes = treeViewSamples.Nodes;
                if (group.Key.Length != 0)
                    nodes = nodes.Add(group.Key).Nodes;

                foreach (var sample in group.OrderBy(sample => sample.Attribute.Name, StringComparer.Ordinal)) {
                    TreeNode node = nodes.Add(sample.Attribute.Name);
                    node.Tag = sample.Type;
                    // The first listed sample is taken, and then every sample flagged
                    // DefaultSample overwrites it. For samples A, B (flagged) and C (flagged), C
                    // becomes the default.
                    if (defaultNode == null || (sample.Attribute.Options & SampleOptions.DefaultSample) != 0)
                        defaultNode = node;
                }
            }

            treeViewSamples.ExpandAll();
            // When no sample is found, defaultNode stays null and nothing is selected.
            treeViewSamples.SelectedNode = defaultNode;
        }

        private void ShowSample(Type type) {
            SampleControl sample;
            if (!createdSamples.TryGetValue(type, out sample)) {
                // The type needs a public parameterless constructor, and it runs only once per
                // type because of the cache.
                sample = (SampleControl) Activator.CreateInstance(type);
                createdSamples.Add(type, sample);
            }

            if (currentSample != null)
                currentSample.OnHidden();

            // Clear removes the previous sample's controls without disposing them, so its cached
            // instance can add them again later.
            panelContent.Controls.Clear();
            panelOptions.Controls.Clear();

            // A sample that set no content control is hosted through its component itself.
            Control content = sample.ContentControl ?? sample.Component;
            content.Dock = DockStyle.Fill;
            panelContent.Controls.Add(content);

            Control options = sample.OptionsControl;
            panelOptions.Visible = options != null;
            if (options != null) {
                // The width is the options control's width plus the left and right padding. For
                // the 200 pixel drag and drop options panel, that gives 200 + 16 = 216.
                panelOptions.Width = options.Width + panelOptions.Padding.Horizontal;
                options.Dock = DockStyle.Fill;
                panelOptions.Controls.Add(options);
            }

            labelHint.Text = ((SampleControlAttribute) Attribute.GetCustomAttribute(type, typeof(SampleControlAttribute))).Hint;

            // The content area grows to the size the sample prefers.
            Size missing = sample.Size - panelContent.DisplayRectangle.Size;
            ClientSize += new Size(Math.Max(0, missing.Width), Math.Max(0, missing.Height));

            currentSample = sample;
            sample.OnDisplayed();
        }
    }
}
