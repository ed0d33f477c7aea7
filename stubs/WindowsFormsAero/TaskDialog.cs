// Stand-in for WindowsFormsAero.TaskDialog: a modal dialog (a plain Form) with the main instruction,
// content, icon and command buttons the caller sets; Show returns the button that closed it.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace WindowsFormsAero.TaskDialog;

[Flags] public enum TaskDialogButton { None = 0, OK = 1, Yes = 2, No = 4, Cancel = 8, Retry = 16, Close = 32 }
public enum Result { None = 0, OK = 1, Cancel = 2, Abort = 3, Retry = 4, Ignore = 5, Yes = 6, No = 7, Close = 8 }
public enum TaskDialogIcon
{
    None, Information, Warning, Stop, Error, Question, SecurityError, SecuritySuccess, SecurityWarning, SecurityShield, SecurityShieldBlue, SecurityShieldGray, Shield, ShieldSuccessGreenBar, ShieldErrorRedBar
}
public enum CommonIcon { None, Information, Warning, Error, ShieldOK, ShieldWarning, ShieldError, ShieldErrorRed }
[Flags] public enum CommonButton { None = 0, OK = 1, Yes = 2, No = 4, Cancel = 8, Retry = 16, Close = 32 }
public enum CommonButtonResult { None = 0, OK = 1, Cancel = 2, Abort = 3, Retry = 4, Ignore = 5, Yes = 6, No = 7, Close = 8 }

public class TaskDialog
{
    public TaskDialog(string instruction, string title = null, string content = null, TaskDialogButton buttons = TaskDialogButton.OK, TaskDialogIcon icon = TaskDialogIcon.None)
    { Instruction = instruction; Title = title; Content = content; CommonButtons = buttons; CommonIcon = icon; }
    public TaskDialog(string instruction, string title, string content, CommonButton buttons, CommonIcon icon)
        : this(instruction, title, content, (TaskDialogButton)buttons, Map(icon)) { }

    public string Title { get; set; }
    public string Instruction { get; set; }
    public string Content { get; set; }
    public TaskDialogButton CommonButtons { get; set; }
    public TaskDialogIcon CommonIcon { get; set; }

    public static Result Show(string instruction, string title, string content, TaskDialogButton buttons, TaskDialogIcon icon)
        => new TaskDialog(instruction, title, content, buttons, icon).Show();
    public static CommonButtonResult Show(string instruction, string title, string content, CommonButton buttons, CommonIcon icon)
        => (CommonButtonResult)new TaskDialog(instruction, title, content, buttons, icon).Show();

    static TaskDialogIcon Map(CommonIcon icon) => icon switch
    {
        WindowsFormsAero.TaskDialog.CommonIcon.Information => TaskDialogIcon.Information,
        WindowsFormsAero.TaskDialog.CommonIcon.Warning or WindowsFormsAero.TaskDialog.CommonIcon.ShieldWarning => TaskDialogIcon.Warning,
        WindowsFormsAero.TaskDialog.CommonIcon.Error or WindowsFormsAero.TaskDialog.CommonIcon.ShieldError or WindowsFormsAero.TaskDialog.CommonIcon.ShieldErrorRed => TaskDialogIcon.Error,
        WindowsFormsAero.TaskDialog.CommonIcon.ShieldOK => TaskDialogIcon.SecuritySuccess,
        WindowsFormsAero.TaskDialog.CommonIcon.None => TaskDialogIcon.None,
        _ => TaskDialogIcon.Shield,
    };

    static Icon SystemIcon(TaskDialogIcon icon)
    {
        var n = icon.ToString();
        if (icon == TaskDialogIcon.None) return null;
        if (n.Contains("Error") || icon == TaskDialogIcon.Stop) return SystemIcons.Error;
        if (n.Contains("Warning")) return SystemIcons.Warning;
        if (icon == TaskDialogIcon.Question) return SystemIcons.Question;
        if (n.Contains("Shield") || n.Contains("Security")) return SystemIcons.Shield;
        return SystemIcons.Information;
    }

    /// <summary>
    /// Builds and shows a Windows Forms dialog in this stub, where the library shows the native
    /// Windows task dialog; the layout, fonts and colours are the stub's own.
    /// </summary>
    public Result Show()
    {
        using var form = new Form { Text = Title ?? Application.ProductName, FormBorderStyle = FormBorderStyle.FixedDialog, MinimizeBox = false,
            MaximizeBox = false, ShowInTaskbar = true, StartPosition = FormStartPosition.CenterScreen,
            AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, BackColor = Color.White, Padding = new Padding(10) };
        var body = new FlowLayoutPanel { FlowDirection = FlowDirection.TopDown, AutoSize = true, WrapContents = false, Dock = DockStyle.Fill };
        var top = new FlowLayoutPanel { AutoSize = true, WrapContents = false };
        var icon = SystemIcon(CommonIcon);
        if (icon != null) top.Controls.Add(new PictureBox { Image = icon.ToBitmap(), Size = new Size(36, 36), SizeMode = PictureBoxSizeMode.CenterImage });
        var text = new FlowLayoutPanel { FlowDirection = FlowDirection.TopDown, AutoSize = true, WrapContents = false };
        Label Text(string s, Font f, Color c) => new Label { Text = s, Font = f, ForeColor = c, AutoSize = true, MaximumSize = new Size(420, 0), Margin = new Padding(3, 6, 3, 3) };
        if (!string.IsNullOrEmpty(Instruction)) text.Controls.Add(Text(Instruction, new Font(form.Font.FontFamily, 11.5f), Color.FromArgb(0, 51, 153)));
        if (!string.IsNullOrEmpty(Content)) text.Controls.Add(Text(Content, form.Font, Color.Black));
        top.Controls.Add(text);
        body.Controls.Add(top);

        var bar = new FlowLayoutPanel { FlowDirection = FlowDirection.RightToLeft, AutoSize = true, Dock = DockStyle.Bottom, BackColor = SystemColors.Control, Padding = new Padding(4) };
        var buttons = CommonButtons == TaskDialogButton.None ? TaskDialogButton.OK : CommonButtons;
        Result chosen = Result.None;
        foreach (var b in new[] { TaskDialogButton.Close, TaskDialogButton.Cancel, TaskDialogButton.Retry, TaskDialogButton.No, TaskDialogButton.Yes, TaskDialogButton.OK }.Where(b => buttons.HasFlag(b)))
        {
            var r = (Result)Enum.Parse(typeof(Result), b.ToString());
            // Captions are the English enum names, unlike the native task dialog, which uses the
            // system's localized button texts.
            var btn = new System.Windows.Forms.Button { Text = b.ToString(), DialogResult = DialogResult.OK };
            btn.Click += (s, e) => chosen = r;
            bar.Controls.Add(btn);
            if (b == TaskDialogButton.Cancel || b == TaskDialogButton.Close || b == TaskDialogButton.No) form.CancelButton = btn;
            form.AcceptButton = btn;
        }
        form.Controls.Add(body);
        form.Controls.Add(bar);
        form.Shown += (s, e) => (form.AcceptButton as Control)?.Focus();
        form.ShowDialog();
        if (chosen == Result.None && buttons.HasFlag(TaskDialogButton.Cancel)) chosen = Result.Cancel;
        return chosen;
    }
}
