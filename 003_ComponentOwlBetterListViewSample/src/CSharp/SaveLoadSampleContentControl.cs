namespace ComponentOwl.BetterListView.Samples.CSharp
{
  using System;
  using System.ComponentModel;
  using System.Diagnostics.CodeAnalysis;
  using System.Drawing;
  using System.IO;
  using System.Reflection;
  using System.Text;
  using System.Windows.Forms;
  using System.Xml;
  using ComponentOwl.Samples;


  /// <summary>
  /// Demo panel with a one-slot buffer. Saving copies the list into currentContent and clears the
  /// list. Loading rebuilds the list from the buffer and empties it. currentContent is a string for
  /// Xml and a byte array for Binary, and LoadContent casts by currentContentFormat, so the two
  /// fields must always be set together.
  /// </summary>
  [SuppressMessage("Microsoft.Design", "CA1061:DoNotHideBaseClassMethods")]
  [SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")] // Exception must be caught later in code.
  [SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
  [ToolboxItem(false)]
  internal sealed class SaveLoadSampleContentControl : UserControl
  {
    #region Fields

    /// <summary>
    /// Sample image for Save button.
    /// </summary>
    private const string PathIconSave = "ComponentOwl.BetterListView.Samples.CSharp.Samples.SaveLoadSample.Resources.icon-save.png";

    /// <summary>
    /// Sample image for Load button.
    /// </summary>
    private const string PathIconLoad = "ComponentOwl.BetterListView.Samples.CSharp.Samples.SaveLoadSample.Resources.icon-load.png";

    /// <summary>
    /// Default filename.
    /// </summary>
    private const string Filename = "BetterListView-content";

    /// <summary>
    /// Extension used for content in binary format.
    /// </summary>
    private const string ExtensionBinary = ".dat";

    /// <summary>
    /// Extension used for content in XML format.
    /// </summary>
    private const string ExtensionXml = ".xml";

    /// <summary>
    /// Filter used for OpenFileDialog and SaveFileDialog.
    /// </summary>
    private const string Filter = "Better ListView Content - XML format (*.xml)|*.xml|Better ListView Content - binary format (*.dat)|*.dat";

    /// <summary>
    /// Dialog caption for Save operation.
    /// </summary>
    private const string CaptionSave = "Save Better ListView Content";

    /// <summary>
    /// Dialog caption for Load operation.
    /// </summary>
    private const string CaptionLoad = "Load Better ListView Content";

    /// <summary>
    /// Stores currently loaded content format.
    /// </summary>
    private ContentFormat currentContentFormat;

    /// <summary>
    /// Stores currently loaded content.
    /// </summary>
    private object currentContent;

    /// <summary>
    /// Designer components.
    /// </summary>
    private IContainer components;

    private BetterListView listView;
    private TextBox textBoxContent;
    private Label label1;
    private Label label2;
    private Button buttonSave;
    private ComboBox comboBoxSave;
    private ComboBox comboBoxLoad;
    private Button buttonLoad;

    #endregion

    #region Constructor

    /// <summary>
    /// Initializes a new instance of the <see cref="SaveLoadSampleContentControl" /> class.
    /// </summary>
    public SaveLoadSampleContentControl()
    {
      // Child controls are created before the design-time return so the designer still sees the
      // layout.
      this.InitializeComponent();

      // Must not continue during design-time as code uses runtime-only functionality.
      if (LicenseManager.UsageMode == LicenseUsageMode.Designtime)
      {
        return;
      }

      // Load toolbar icons.
      Assembly assemblyLocal = Assembly.GetExecutingAssembly();
      // GetManifestResourceStream returns null when the name does not match an embedded resource,
      // so these constants must track the resource file locations.
      this.buttonSave.Image = Image.FromStream(assemblyLocal.GetManifestResourceStream(PathIconSave));
      this.buttonLoad.Image = Image.FromStream(assemblyLocal.GetManifestResourceStream(PathIconLoad));

      // Set default selected items of dropdown menus.
      this.comboBoxSave.SelectedIndex = 0;
      // The click handlers switch on these indices. Leaving them at -1 would make both buttons do
      // nothing.
      this.comboBoxLoad.SelectedIndex = 0;

      // Update the list.
      this.listView.BeginUpdate();

      // Add columns.
      this.listView.Columns.AddRange(new[]
      {
        new BetterListViewColumnHeader("Variety", width: 200),
        new BetterListViewColumnHeader("Area", width: 96),
      });

      // Set column font.
      Font fontColumn = WinFormsUtils.CreateFont();
      // All columns share one Font instance.
      foreach (var column in this.listView.Columns)
      {
        column.Font = fontColumn;
      }

      // Add groups.
      this.listView.Groups.AddRange(new[]
      {
        new BetterListViewGroup("White Wine"),
        new BetterListViewGroup("Red Wine"),
        new BetterListViewGroup("Pink Wine"),
      });

      // Add items.
      this.listView.Items.AddRange(new[]
      {
        new BetterListViewItem(new[] { "Chardonnay", "5.1%" }),
        new BetterListViewItem(new[] { "Sauvignon Blanc", "3.0%" }),
        new BetterListViewItem(new[] { "Riesling", "0.4%" }),
        new BetterListViewItem(new[] { "Merlot", "13.6%" }),
        new BetterListViewItem(new[] { "Pinot Noir", "3.4%" }),
        new BetterListViewItem(new[] { "Alicante Bouschet", "0.7%" }),
        new BetterListViewItem(new[] { "Gewürztraminer", "0.4%" }),
      });

      // Set item color.
      Color colorItem = Color.DarkSlateGray;

      // Set item font.
      Font fontItem = WinFormsUtils.CreateFont(10);
      Font fontItemArea = WinFormsUtils.CreateFont(FontStyle.Italic);
      foreach (var item in this.listView.Items)
      {
        item.Font = fontItem;
        // Turned off so the Area sub-item keeps its own alignment, colour and font rather than the
        // item's.
        item.UseItemStyleForSubItems = false;
        // Every item added above has exactly two texts, so index 1 always exists here.
        var subItemArea = item.SubItems[1];
        subItemArea.AlignHorizontal = TextAlignmentHorizontal.Right;
        subItemArea.ForeColor = colorItem;
        subItemArea.Font = fontItemArea;
      }

      // Do not show +/- button for Sauvignon Blanc item as we have something there to replace it.
      this.listView.Items[1].AllowShowExpandButton = false;

      // Add child item of Sauvignon Blanc item.
      BetterListViewItem item2 = new BetterListViewItem();
      item2.Selectable = false; // This child item cannot be selected or focused.
      item2.Text = "Recommended wine";
      item2.Font = WinFormsUtils.CreateFont(8, FontStyle.Bold | FontStyle.Italic);
      item2.ForeColor = Color.DimGray;
      // The child is added after the styling loop on purpose. It has no second sub-item, so the
      // loop's SubItems[1] must never reach it.
      this.listView.Items[1].ChildItems.Add(item2);

      // Assign items to their respective groups.
      this.listView.Groups[0].Items.AddRange(new[] { this.listView.Items[0], this.listView.Items[1], this.listView.Items[2] });
      this.listView.Groups[1].Items.AddRange(new[] { this.listView.Items[3], this.listView.Items[4], this.listView.Items[5] });
      this.listView.Groups[2].Items.AddRange(new[] { this.listView.Items[6] });

      // Further configure the list.
      this.listView.FullRowSelect = true;
      this.listView.ShowGroups = true;
      this.listView.View = BetterListViewView.Details;

      // Update the list.
      this.listView.EndUpdate();
    }

    #endregion

    #region Properties

    /// <summary>
    /// Gets the Better ListView control.
    /// </summary>
    public BetterListView ListView
    {
      get
      {
        return this.listView;
      }
    }

    #endregion

    #region Event handlers

    /// <summary>
    /// Handles the Click event of the buttonSave control.
    /// </summary>
    /// <param name="sender">The source of the event.</param>
    /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    private void ButtonSaveClick(object sender, EventArgs e)
    {
      // Cases follow the order of comboBoxSave's entries in InitializeComponent. Any other index
      // does nothing.
      switch (this.comboBoxSave.SelectedIndex)
      {
        case 0: // Save to XML
          this.SaveContent(ContentFormat.Xml);
          return;
        case 1: // Save to binary
          this.SaveContent(ContentFormat.Binary);
          return;
        case 2: // Save to file...
          this.SaveContentFile();
          return;
      }
    }

    /// <summary>
    /// Handles the Click event of the buttonLoad control.
    /// </summary>
    /// <param name="sender">The source of the event.</param>
    /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
    private void ButtonLoadClick(object sender, EventArgs e)
    {
      // Cases follow the order of comboBoxLoad's entries in InitializeComponent. Any other index
      // does nothing.
      switch (this.comboBoxLoad.SelectedIndex)
      {
        case 0: // Load from control
          this.LoadContent();
          return;
        case 1: // Load from file...
          this.LoadContentFile();
          return;
      }
    }

    /// <summary>
    /// Handles the Click event of the toolStripMenuItemSaveXml control.
    /// </summary>
    /// <param name="sender">The source of the event.</param>
    /// <param name="eventArgs">The <see cref="EventArgs" /> instance containing the event data.</param>
    private void ToolStripMenuItemSaveXmlOnClick(object sender, EventArgs eventArgs)
    {
      this.SaveContent(ContentFormat.Xml);
    }

    /// <summary>
    /// Handles the Click event of the toolStripMenuItemSaveBinary control.
    /// </summary>
    /// <param name="sender">The source of the event.</param>
    /// <param name="eventArgs">The <see cref="EventArgs" /> instance containing the event data.</param>
    private void ToolStripMenuItemSaveBinaryOnClick(object sender, EventArgs eventArgs)
    {
      this.SaveContent(ContentFormat.Binary);
    }

    /// <summary>
    /// Handles the Click event of the toolStripMenuItemSaveFile control.
    /// </summary>
    /// <param name="sender">The source of the event.</param>
    /// <param name="eventArgs">The <see cref="EventArgs" /> instance containing the event data.</param>
    private void ToolStripMenuItemSaveFileOnClick(object sender, EventArgs eventArgs)
    {
      this.SaveContentFile();
    }

    /// <summary>
    /// Handles the Click event of the toolStripMenuItemLoadControl control.
    /// </summary>
    /// <param name="sender">The source of the event.</param>
    /// <param name="eventArgs">The <see cref="EventArgs" /> instance containing the event data.</param>
    private void ToolStripMenuItemLoadControlOnClick(object sender, EventArgs eventArgs)
    {
      this.LoadContent();
    }

    /// <summary>
    /// Handles the Click event of the toolStripMenuItemLoadFile control.
    /// </summary>
    /// <param name="sender">The source of the event.</param>
    /// <param name="eventArgs">The <see cref="EventArgs" /> instance containing the event data.</param>
    private void ToolStripMenuItemLoadFileOnClick(object sender, EventArgs eventArgs)
    {
      this.LoadContentFile();
    }

    #endregion

    #region Helpers

    /// <summary>
    /// Gets the string representation of the byte value.
    /// </summary>
    /// <param name="bytes">Bytes to convert.</param>
    /// <returns>
    /// Hexadecimal string representation in lower-case.
    /// </returns>
    private static string GetHexString(byte[] bytes)
    {
      // Example: bytes 0x0A, 0xFF become "0A-FF", then "0aff". That is two characters per byte,
      // and an empty array gives an empty string.
      return BitConverter.ToString(bytes).Replace("-", string.Empty).ToLower();
    }

    /// <summary>
    /// Normalizes the string to common form.
    /// </summary>
    /// <param name="value">String to process.</param>
    /// <returns>
    /// Processed string.
    /// </returns>
    private static string NormalizeString(string value)
    {
      // Example: " .Dat " becomes ".DAT", so extension checks ignore case and surrounding spaces.
      // A null value throws.
      return value.Trim().ToUpperInvariant();
    }

    /// <summary>
    /// Saves the content of the Better ListView control into the control's content buffer (see <see cref="LoadContent" />) and clears the list.
    /// </summary>
    /// <param name="contentFormat">Format of the content given by the paramater.</param>
    /// <exception cref="ApplicationException">Invalid content format.</exception>
    [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
    [SuppressMessage("Microsoft.Globalization", "CA1506:AvoidExcessiveClassCoupling", Justification = "This single method is OK to include this amount of code.")]
    private void SaveContent(ContentFormat contentFormat)
    {
      // Check if the list has content.
      if (!this.CheckSaveContent())
      {
        // Nothing is saved or cleared, and any earlier buffer is kept.
        return;
      }

      // Everything OK. Save the content.
      this.Cursor = Cursors.WaitCursor;
      // Any earlier buffered content is replaced without warning.
      switch (contentFormat)
      {
        case ContentFormat.Xml:
        {
          MemoryStream memoryStream = new MemoryStream();
          XmlTextWriter xmlTextWriter = new XmlTextWriter(memoryStream, Encoding.UTF8);
          xmlTextWriter.Formatting = Formatting.Indented;
          this.listView.SaveContentXml(xmlTextWriter);
          // The writer must be closed before ToArray so that its buffered output reaches the
          // memory stream. ToArray still works on a closed MemoryStream.
          xmlTextWriter.Close();
          string data = Encoding.UTF8.GetString(memoryStream.ToArray());
          memoryStream.Close();
          memoryStream.Dispose();
          this.textBoxContent.Text = data;
          // Stored as a string because LoadContent casts it back with (string).
          this.currentContentFormat = ContentFormat.Xml;
          this.currentContent = data;
        }
        break;
        case ContentFormat.Binary:
        {
          MemoryStream memoryStream = new MemoryStream();
          this.listView.SaveContentBinary(memoryStream);
          byte[] data = memoryStream.ToArray();
          memoryStream.Close();
          memoryStream.Dispose();
          this.textBoxContent.Text = GetHexString(data);
          this.currentContentFormat = ContentFormat.Binary;
          // The text box shows only the hex form. The buffer keeps the raw bytes that LoadContent
          // casts back with (byte[]).
          this.currentContent = data;
        }
        break;
        default:
          // Reached for any value other than Xml or Binary, Undefined included.
          throw new ApplicationException(string.Format(System.Globalization.CultureInfo.CurrentCulture, "Unknown content format: '{0}'.", contentFormat));
      }

      // Clear the list.
      this.listView.Clear();

      this.Cursor = Cursors.Default;
    }

    /// <summary>
    /// Saves the content of the Better ListView control to a file and clears the list.
    /// </summary>
    [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
    private void SaveContentFile()
    {
      // Check if the list has content.
      if (!this.CheckSaveContent())
      {
        return;
      }

      // Everything OK. Show save dialog.
      this.Cursor = Cursors.WaitCursor;
      SaveFileDialog saveFileDialog = new SaveFileDialog();
      saveFileDialog.AddExtension = true;
      saveFileDialog.DefaultExt = ExtensionXml;
      saveFileDialog.DereferenceLinks = true;
      saveFileDialog.FileName = Filename;
      saveFileDialog.Filter = Filter;
      saveFileDialog.FilterIndex = 0;
      saveFileDialog.InitialDirectory = Application.StartupPath;
      saveFileDialog.SupportMultiDottedExtensions = true;
      saveFileDialog.Title = CaptionSave;
      // The format is chosen from the extension of the typed file name, not from the filter the
      // user picked. Any other extension only shows a message, and the list is kept.
      if (saveFileDialog.ShowDialog() == DialogResult.OK)
      {
        string filename = saveFileDialog.FileName;
        string extension = Path.GetExtension(filename);
        bool saved = false;

        // Deal with possible exceptions.
        this.listView.BeginUpdate();
        try
        {
          // Save the file.
          if (NormalizeString(extension).Equals(NormalizeString(ExtensionBinary), StringComparison.Ordinal))
          {
            this.listView.SaveContentBinary(filename);
            saved = true;
          }
          else if (NormalizeString(extension).Equals(NormalizeString(ExtensionXml), StringComparison.Ordinal))
          {
            this.listView.SaveContentXml(filename);
            saved = true;
          }
          else
          {
            MessageBox.Show("Unsupported extension.", CaptionSave, MessageBoxButtons.OK, MessageBoxIcon.Information);
          }
        }
        catch (Exception ex)
        {
          MessageBox.Show(string.Format(System.Globalization.CultureInfo.CurrentCulture, "An error occured during saving: '{0}'.", ex.Message), CaptionSave, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        // Clear the list to bring the result visual feedback.
        if (saved)
        {
          // The list is cleared only after a successful save, and before EndUpdate, so it repaints
          // once.
          this.listView.Clear();

          this.listView.EndUpdate();
          MessageBox.Show(string.Format(System.Globalization.CultureInfo.CurrentCulture, "Content has been successfully saved to:{0}'{1}'.", Environment.NewLine, filename), CaptionSave, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
        else
        {
          this.listView.EndUpdate();
        }
      }

      // Disposed whether or not the dialog was confirmed.
      saveFileDialog.Dispose();
      this.Cursor = Cursors.Default;
    }

    /// <summary>
    /// Loads the content saved by <see cref="SaveContent" /> into the Better ListView control.
    /// </summary>
    /// <exception cref="ApplicationException">Invalid content format.</exception>
    [SuppressMessage("Microsoft.Globalization", "CA1506:AvoidExcessiveClassCoupling", Justification = "This single method is OK to include this amount of code.")]
    private void LoadContent()
    {
      // After each successful load the buffer is reset to Undefined, so the same content can be
      // loaded only once. A second load shows the message below.
      switch (this.currentContentFormat)
      {
        case ContentFormat.Xml:
        {
          this.Cursor = Cursors.WaitCursor;

          // Load data from memory.
          MemoryStream memoryStream = new MemoryStream(Encoding.UTF8.GetBytes((string)this.currentContent));
          XmlTextReader xmlTextReader = new XmlTextReader(memoryStream);
          // Drops the whitespace that the indented writer put between elements, so the list reads
          // only the element nodes.
          xmlTextReader.WhitespaceHandling = WhitespaceHandling.None;
          this.listView.LoadContentXml(xmlTextReader);
          xmlTextReader.Close();
          memoryStream.Close();
          memoryStream.Dispose();
          this.textBoxContent.Text = string.Empty;
          this.currentContentFormat = ContentFormat.Undefined;
          this.currentContent = null;
          this.Cursor = Cursors.Default;
        }
        break;
        case ContentFormat.Binary:
        {
          this.Cursor = Cursors.WaitCursor;
          // The stream reads directly from the stored array.
          MemoryStream memoryStream = new MemoryStream((byte[])this.currentContent);
          this.listView.LoadContentBinary(memoryStream);
          this.textBoxContent.Text = string.Empty;
          this.currentContentFormat = ContentFormat.Undefined;
          this.currentContent = null;
          this.Cursor = Cursors.Default;
        }
        break;
        case ContentFormat.Undefined:
        {
          MessageBox.Show("There is no content to load." + Environment.NewLine + "Please save the content first" + Environment.NewLine + "using button at the bottom of the form.",
              "Load Content", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
        break;
        default:
          throw new ApplicationException(string.Format(System.Globalization.CultureInfo.CurrentCulture, "Unknown content format:{0}'{1}'.", Environment.NewLine, this.currentContentFormat));
      }
    }

    /// <summary>
    /// Loads the content saved by <see cref="SaveContentFile" /> into the Better ListView control.
    /// </summary>
    [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
    private void LoadContentFile()
    {
      // Prepare and show file open dialog.
      OpenFileDialog openFileDialog = new OpenFileDialog();
      openFileDialog.AddExtension = true;
      openFileDialog.CheckFileExists = true;
      openFileDialog.CheckPathExists = true;
      openFileDialog.DefaultExt = ExtensionXml;
      openFileDialog.DereferenceLinks = true;
      openFileDialog.FileName = Filename;
      openFileDialog.Filter = Filter;
      openFileDialog.FilterIndex = 0;
      openFileDialog.InitialDirectory = Application.StartupPath;
      openFileDialog.Multiselect = false;
      openFileDialog.SupportMultiDottedExtensions = true;
      openFileDialog.Title = CaptionLoad;
      if (openFileDialog.ShowDialog() == DialogResult.OK)
      {
        string filename = openFileDialog.FileName;
        string extension = Path.GetExtension(filename);
        bool loaded = false;

        // Load the file.
        try
        {
          // As when saving, the file type comes from the extension alone, compared without regard
          // to case.
          if (NormalizeString(extension).Equals(NormalizeString(ExtensionBinary), StringComparison.Ordinal))
          {
            this.Cursor = Cursors.WaitCursor;
            this.listView.LoadContentBinary(filename);
            this.Cursor = Cursors.Default;
            loaded = true;
          }
          else if (NormalizeString(extension).Equals(NormalizeString(ExtensionXml), StringComparison.Ordinal))
          {
            this.Cursor = Cursors.WaitCursor;
            this.listView.LoadContentXml(filename);
            this.Cursor = Cursors.Default;
            loaded = true;
          }
          else
          {
            MessageBox.Show("Unsupported extension.", CaptionLoad, MessageBoxButtons.OK, MessageBoxIcon.Information);
          }
        }
        catch (Exception ex)
        {
          this.Cursor = Cursors.Default;
          MessageBox.Show(string.Format(System.Globalization.CultureInfo.CurrentCulture, "An error occured during loading content:{0}'{1}'.", Environment.NewLine, ex.Message), CaptionLoad, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        // Optionally delete the file.
        if (loaded)
        {
          // Deletion is offered only after a successful load. Answering No keeps the file.
          DialogResult dialogDeleteResult = MessageBox.Show(
            string.Format(System.Globalization.CultureInfo.CurrentCulture, "Content has been successfully loaded from:{0}'{1}'.{0}{0}Delete the source file?", Environment.NewLine, filename),
            CaptionLoad, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1);
          if (dialogDeleteResult == DialogResult.Yes)
          {
            // Any of these delete failures shows the same message. The list already loaded is kept
            // either way.
            try
            {
              File.Delete(filename);
            }
            catch (DirectoryNotFoundException)
            {
              ShowDeleteError(CaptionLoad);
            }
            catch (IOException)
            {
              ShowDeleteError(CaptionLoad);
            }
            catch (NotSupportedException)
            {
              ShowDeleteError(CaptionLoad);
            }
            catch (UnauthorizedAccessException)
            {
              ShowDeleteError(CaptionLoad);
            }
          }
        }
      }

      // Disposed whether or not the dialog was confirmed.
      openFileDialog.Dispose();
    }

    /// <summary>
    /// Shows and error message that the source file cannot be deleted.
    /// </summary>
    /// <param name="caption">Dialog caption.</param>
    private void ShowDeleteError(string caption)
    {
      MessageBox.Show(string.Format(System.Globalization.CultureInfo.CurrentCulture, "Unable to remove the source file.{0}Please remove the file manually.", Environment.NewLine),
        caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
    }

    /// <summary>
    /// Checks if the list contains content.
    /// </summary>
    /// <returns><c>true</c> if the list has content or <c>false</c> if not.</returns>
    private bool CheckSaveContent()
    {
      // Check if the list has content.
      if (this.listView.Columns.Count != 0 || this.listView.Items.Count != 0 || this.listView.Groups.Count != 0)
      {
        return true;
      }

      // Ask user if he would like to save anyway.
      DialogResult dialogResult = MessageBox.Show("The list has no content in it." + Environment.NewLine + "Save anyway?", "Save Content", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
      return dialogResult == DialogResult.Yes;
    }

    #endregion

    #region Designer

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing"><c>true</c> if managed resources should be disposed; otherwise, <c>false</c>.</param>
    protected override void Dispose(bool disposing)
    {
      if (disposing && this.components != null)
      {
        this.components.Dispose();
      }

      base.Dispose(disposing);
    }

    /// <summary>
    /// Initializes child controls and layout.
    /// </summary>
    private void InitializeComponent()
    {
      this.listView = new BetterListView();
      this.textBoxContent = new TextBox();
      this.label1 = new Label();
      this.label2 = new Label();
      this.buttonSave = new Button();
      this.comboBoxSave = new ComboBox();
      this.comboBoxLoad = new ComboBox();
      this.buttonLoad = new Button();
      ((ISupportInitialize)this.listView).BeginInit();
      this.SuspendLayout();

      // listView
      this.listView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
      this.listView.Location = new Point(0, 24);
      this.listView.Name = "listView";
      this.listView.Size = new Size(320, 272);
      this.listView.TabIndex = 0;

      // textBoxContent
      this.textBoxContent.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      this.textBoxContent.BackColor = SystemColors.Window;
      this.textBoxContent.Font = new Font("Courier New", 8.25f, FontStyle.Regular, GraphicsUnit.Point, (byte)238);
      this.textBoxContent.Location = new Point(336, 24);
      this.textBoxContent.Multiline = true;
      this.textBoxContent.Name = "textBoxContent";
      this.textBoxContent.ReadOnly = true;
      this.textBoxContent.ScrollBars = ScrollBars.Vertical;
      this.textBoxContent.Size = new Size(320, 272);
      this.textBoxContent.TabIndex = 1;

      // label1
      this.label1.Location = new Point(0, 0);
      this.label1.Name = "label1";
      this.label1.Size = new Size(320, 23);
      this.label1.TabIndex = 9;
      this.label1.Text = "Better ListView with some content:";

      // label2
      this.label2.Location = new Point(336, 0);
      this.label2.Name = "label2";
      this.label2.Size = new Size(320, 23);
      this.label2.TabIndex = 10;
      this.label2.Text = "Stored content data:";

      // buttonSave
      this.buttonSave.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
      this.buttonSave.Location = new Point(8, 304);
      this.buttonSave.Name = "buttonSave";
      this.buttonSave.Size = new Size(48, 48);
      this.buttonSave.TabIndex = 11;
      this.buttonSave.UseVisualStyleBackColor = true;
      this.buttonSave.Click += new EventHandler(this.ButtonSaveClick);

      // comboBoxSave
      this.comboBoxSave.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
      this.comboBoxSave.DropDownStyle = ComboBoxStyle.DropDownList;
      this.comboBoxSave.FormattingEnabled = true;
      this.comboBoxSave.Items.AddRange(new object[]
      {
        "Save to XML",
        "Save to binary",
        "Save to file...",
      });
      this.comboBoxSave.Location = new Point(72, 320);
      this.comboBoxSave.Name = "comboBoxSave";
      this.comboBoxSave.Size = new Size(240, 21);
      this.comboBoxSave.TabIndex = 12;

      // comboBoxLoad
      this.comboBoxLoad.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
      this.comboBoxLoad.DropDownStyle = ComboBoxStyle.DropDownList;
      this.comboBoxLoad.FormattingEnabled = true;
      this.comboBoxLoad.Items.AddRange(new object[]
      {
        "Load from control",
        "Load from file...",
      });
      this.comboBoxLoad.Location = new Point(408, 320);
      this.comboBoxLoad.Name = "comboBoxLoad";
      this.comboBoxLoad.Size = new Size(240, 21);
      this.comboBoxLoad.TabIndex = 14;

      // buttonLoad
      this.buttonLoad.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
      this.buttonLoad.Location = new Point(344, 304);
      this.buttonLoad.Name = "buttonLoad";
      this.buttonLoad.Size = new Size(48, 48);
      this.buttonLoad.TabIndex = 13;
      this.buttonLoad.UseVisualStyleBackColor = true;
      this.buttonLoad.Click += new EventHandler(this.ButtonLoadClick);

      // SaveLoadSampleContentControl
      this.AutoScaleDimensions = new SizeF(96f, 96f);
      this.AutoScaleMode = AutoScaleMode.Dpi;
      this.Controls.Add(this.comboBoxLoad);
      this.Controls.Add(this.buttonLoad);
      this.Controls.Add(this.comboBoxSave);
      this.Controls.Add(this.buttonSave);
      this.Controls.Add(this.label2);
      this.Controls.Add(this.label1);
      this.Controls.Add(this.textBoxContent);
      this.Controls.Add(this.listView);
      this.Name = "SaveLoadSampleContentControl";
      this.Size = new Size(656, 360);
      ((ISupportInitialize)this.listView).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();
    }

    #endregion
  }
}
