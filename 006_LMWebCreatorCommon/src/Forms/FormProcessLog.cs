/*
 * Shows per-task error logs from a shared dictionary: a list of keys and messages, a details box
 * with the full report, a copy button and Ctrl+C copy. On OK it can send a crash report. GetReport
 * rebuilds the report text from the live dictionary on every call. As a result, entries added
 * after construction show up when copying or sending, but not in the list, which is filled once.
 */
using System;
using System.Collections.Concurrent;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace LMWebCreatorCommon.Forms
{
  public partial class FormProcessLog: BaseForm
  {
    /// <summary>
    /// The three text parts of one log entry, which GetReport writes after the key in this order.
    /// </summary>
    public record struct ErrorInfo(string ErrorMessage, string ErrorOutput, string ConsoleOutput);

    private readonly ConcurrentDictionary<string, ErrorInfo> logs;
    private readonly Action<String> sendCrashReport;

    private string GetReport()
    {
      // Entries are sorted by key, and each key and field goes on its own line with a blank line
      // between entries. An empty dictionary yields an empty string, and null fields become empty
      // lines.
      return string.Join(Environment.NewLine + Environment.NewLine, logs.OrderBy(x => x.Key).Select(x => x.Key + Environment.NewLine + x.Value.ErrorMessage + Environment.NewLine + x.Value.ErrorOutput + Environment.NewLine + x.Value.ConsoleOutput));
    }

    public FormProcessLog(ConcurrentDictionary<string, ErrorInfo> logs, Action<String> sendCrashReport)
    {
      InitializeComponent();
      this.logs = logs;
      this.sendCrashReport = sendCrashReport;

      var detailsBox = new TextBox
      {
        Multiline = true,
        ReadOnly = true,
        ScrollBars = ScrollBars.Both,
        WordWrap = false,
        Dock = DockStyle.Bottom,
        Height = 150,
        Text = GetReport()
      };
      Controls.Add(detailsBox);
      // Z-order decides docking: the details box and then Panel1 are sent to the back, so both
      // are laid out before the ListView fills the space that remains.
      detailsBox.SendToBack();
      Panel1.SendToBack();

      // Copy button docked to the right of Panel1
      var resources = new ComponentResourceManager(typeof(FormProcessLog));
      var btnCopy = new Button
      {
        Text = resources.GetString("CopyReport.Text"),
        AutoSize = true,
        Dock = DockStyle.Right
      };
      btnCopy.Click += (_, _) => Clipboard.SetText(GetReport());
      Panel1.Controls.Add(btnCopy);
      // Bringing the button to the front makes it lay out after Panel1's existing docked children.
      btnCopy.BringToFront();

      // Ctrl+C copies the whole report while the list is focused
      ListView1.KeyDown += (_, e) =>
      {
        if (e.Control && e.KeyCode == Keys.C)
        {
          Clipboard.SetText(GetReport());
          // Suppressing the key press keeps Ctrl+C from reaching the list's own key handling.
          e.SuppressKeyPress = true;
        }
      };

      if (LMWebCreatorCommon.Context.CoreCtx.IsMobile)
      {
        var file = new FileInfo(System.Windows.Forms.Application.ExecutablePath);
        // The icon path is built from the executable's folder.
        Icon = new Icon(file.Directory.FullName + @"\mobile.ico");
      }

      var convertBuildColumn = new ColumnHeader
      {
        Text = "Convert / Build",
        Width = 180
      };
      // Inserted at index 0, so each item's Text fills this column and its sub-items fill the
      // designer's two columns. Ascending sorting orders the list by this column.
      ListView1.Columns.Insert(0, convertBuildColumn);

      foreach (string text in logs.Keys)
      {
        // Example: "Build | Project A" splits into "Build" and "Project A", with the 3 skipping
        // the separator. "Deploy | x" is not split, leaving the first column empty and the whole
        // key in the second.
        int sep = text.IndexOf(" | ", StringComparison.Ordinal);
        bool isFiltered = text.StartsWith("Convert", StringComparison.Ordinal) || text.StartsWith("Build", StringComparison.Ordinal);

        ListViewItem item = new ListViewItem(
            (isFiltered && sep >= 0) ? text.Substring(0, sep) : ""
        );
        item.SubItems.Add((isFiltered && sep >= 0) ? text.Substring(sep + 3) : text);
        item.SubItems.Add(logs[text].ErrorMessage);
        ListView1.Items.Add(item);
      }
    }

    private void ButOK_Click(object sender, EventArgs e)
    {
      // The crash report is built at click time and sent only when the box is checked. The form
      // closes either way.
      if (cboxReportBug.Checked)
        sendCrashReport.Invoke(GetReport());
      Close();
    }
  }
}
