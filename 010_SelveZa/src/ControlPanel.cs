/*
 * A window that lists the add-in folders by name and deploys, removes or force-removes the one
 * selected. The three action buttons are enabled only while an item is selected. RunDeployer sends
 * Console.Out to a StringWriter while the console deployment runs, restores it afterwards and
 * shows the captured text.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace SelveZa {
  /// <summary>
  /// GUI mode (-g). Lists the add-in folders found beside the deployer and deploys, removes or
  /// force-removes the chosen one through Program.DeploySettingFiles, showing what it prints.
  /// </summary>
  internal class ControlPanel : Form {
    private readonly List<string> m_AddInFolders;
    private ListBox addInList;
    private Button deployButton;
    private Button removeButton;
    private Button forceRemoveButton;
    private Button closeButton;
    private TextBox outputText;

    /// <summary>
    /// The list items are the folder names in the same order as m_AddInFolders, and the selected
    /// name is what the deployment receives.
    /// </summary>
    public ControlPanel(List<string> addInFolders) {
      m_AddInFolders = addInFolders;
      InitializeComponent();
      foreach (string addInFolder in m_AddInFolders) {
        addInList.Items.Add(Path.GetFileName(addInFolder));
      }
      EnableButtons();
    }

    private void InitializeComponent() {
      addInList = new ListBox();
      deployButton = new Button();
      removeButton = new Button();
      forceRemoveButton = new Button();
      closeButton = new Button();
      outputText = new TextBox();
      SuspendLayout();

      addInList.Location = new Point(12, 12);
      addInList.Size = new Size(240, 160);
      addInList.Name = "addInList";
      addInList.SelectedIndexChanged += (sender, e) => EnableButtons();

      deployButton.Location = new Point(264, 12);
      deployButton.Size = new Size(120, 28);
      deployButton.Name = "deployButton";
      deployButton.Text = "Deploy";
      deployButton.Click += (sender, e) => RunDeployer(true, false);

      removeButton.Location = new Point(264, 46);
      removeButton.Size = new Size(120, 28);
      removeButton.Name = "removeButton";
      removeButton.Text = "Remove";
      removeButton.Click += (sender, e) => RunDeployer(false, false);

      forceRemoveButton.Location = new Point(264, 80);
      forceRemoveButton.Size = new Size(120, 28);
      forceRemoveButton.Name = "forceRemoveButton";
      forceRemoveButton.Text = "Force remove";
      forceRemoveButton.Click += (sender, e) => RunDeployer(false, true);

      closeButton.Location = new Point(264, 144);
      closeButton.Size = new Size(120, 28);
      closeButton.Name = "closeButton";
      closeButton.Text = "Close";
      closeButton.Click += (sender, e) => Close();

      outputText.Location = new Point(12, 184);
      outputText.Size = new Size(696, 280);
      outputText.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      outputText.Name = "outputText";
      outputText.Multiline = true;
      outputText.ReadOnly = true;
      outputText.ScrollBars = ScrollBars.Both;
      outputText.WordWrap = false;
      outputText.Font = new Font(FontFamily.GenericMonospace, 9F);

      ClientSize = new Size(720, 476);
      Controls.Add(addInList);
      Controls.Add(deployButton);
      Controls.Add(removeButton);
      Controls.Add(forceRemoveButton);
      Controls.Add(closeButton);
      Controls.Add(outputText);
      CancelButton = closeButton;
      Name = "ControlPanel";
      Text = "Calronia IronCAD Addin deployer";
      ResumeLayout(false);
      PerformLayout();
    }

    private void EnableButtons() {
      bool selected = addInList.SelectedItem != null;
      deployButton.Enabled = selected;
      removeButton.Enabled = selected;
      forceRemoveButton.Enabled = selected;
    }

    /// <summary>
    /// Runs the console deployment for the chosen add-in and shows its console output.
    /// </summary>
    private void RunDeployer(bool install, bool forceRemove) {
      if (addInList.SelectedItem == null) {
        return;
      }
      TextWriter consoleOut = Console.Out;
      var output = new StringWriter();
      Cursor = Cursors.WaitCursor;
      try {
        // Console.Out is restored in finally, even when the deployment throws. In that case the
        // exception propagates and nothing is shown.
        Console.SetOut(output);
        Program.DeploySettingFiles(m_AddInFolders, (string)addInList.SelectedItem, install, forceRemove);
      } finally {
        Console.SetOut(consoleOut);
        Cursor = Cursors.Default;
      }
      consoleOut.Write(output.ToString());
      // Each "\r\n" becomes "\n" first and then every "\n" becomes Environment.NewLine, so both
      // line-ending styles show as separate lines in the text box.
      outputText.AppendText(output.ToString().Replace("\r\n", "\n").Replace("\n", Environment.NewLine));
    }
  }
}
