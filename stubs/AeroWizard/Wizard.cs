// Stand-in for AeroWizard: a wizard control that pages through its WizardPages with Back, Next/Finish
// and Cancel, raising the pages' Initialize and Commit events and the control's Cancelling and
// Finished events.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace AeroWizard;

public enum WizardClassicStyle { Automatic, WinXP }

public class WizardPageConfirmEventArgs : CancelEventArgs
{
    public WizardPageConfirmEventArgs(WizardPage page) { Page = page; }
    public WizardPage Page { get; }
}

public class WizardPageInitEventArgs : EventArgs
{
    public WizardPageInitEventArgs(WizardPage page, WizardPage previousPage) { Page = page; PreviousPage = previousPage; }
    public WizardPage Page { get; }
    public WizardPage PreviousPage { get; }
}

public class WizardPage : Panel
{
    bool _allowNext = true, _allowBack = true, _allowCancel = true, _showNext = true, _isFinishPage, _suppress;
    WizardPage _nextPage;
    internal WizardControl Owner;
    public WizardPage() { Dock = DockStyle.Fill; Visible = false; }

    public bool AllowNext { get => _allowNext; set { _allowNext = value; Changed(); } }
    public bool AllowBack { get => _allowBack; set { _allowBack = value; Changed(); } }
    public bool AllowCancel { get => _allowCancel; set { _allowCancel = value; Changed(); } }
    public bool ShowNext { get => _showNext; set { _showNext = value; Changed(); } }
    public bool IsFinishPage { get => _isFinishPage; set { _isFinishPage = value; Changed(); } }
    /// <summary>A suppressed page is skipped when paging forward.</summary>
    public bool Suppress { get => _suppress; set { _suppress = value; Changed(); } }
    /// <summary>The page Next goes to; null for the following page in the list.</summary>
    public WizardPage NextPage { get => _nextPage; set { _nextPage = value; Changed(); } }

    public event EventHandler<WizardPageConfirmEventArgs> Commit;
    public event EventHandler<WizardPageInitEventArgs> Initialize;

    [Browsable(true)] public override string Text { get => base.Text; set { base.Text = value; Changed(); } }

    void Changed() { if (Owner?.SelectedPage == this) Owner.UpdateChrome(); }
    internal bool RaiseCommit() { var e = new WizardPageConfirmEventArgs(this); Commit?.Invoke(this, e); return !e.Cancel; }
    internal void RaiseInitialize(WizardPage previous) => Initialize?.Invoke(this, new WizardPageInitEventArgs(this, previous));
}

public class WizardPageCollection : Collection<WizardPage>
{
    readonly WizardControl _owner;
    internal WizardPageCollection(WizardControl owner) { _owner = owner; }
    public void AddRange(WizardPage[] pages) { foreach (var p in pages) Add(p); }
    protected override void InsertItem(int index, WizardPage page)
    {
        base.InsertItem(index, page);
        page.Owner = _owner;
        _owner.Content.Controls.Add(page);
    }
    protected override void RemoveItem(int index)
    {
        _owner.Content.Controls.Remove(this[index]);
        base.RemoveItem(index);
    }
}

public class WizardControl : Control, ISupportInitialize
{
    internal readonly Panel Content = new Panel { Dock = DockStyle.Fill, Padding = new Padding(38, 8, 20, 4) };
    readonly Label _title = new Label { Dock = DockStyle.Top, Height = 26, Padding = new Padding(30, 6, 0, 0), ForeColor = SystemColors.ControlDarkDark };
    readonly Label _heading = new Label { Dock = DockStyle.Top, Height = 36, Padding = new Padding(34, 6, 0, 0), ForeColor = Color.FromArgb(0, 51, 153) };
    readonly FlowLayoutPanel _bar = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 42, FlowDirection = FlowDirection.RightToLeft, Padding = new Padding(8), BackColor = SystemColors.Control };
    readonly Button _back = new Button { Text = "< &Back" }, _next = new Button { Text = "&Next" }, _cancel = new Button { Text = "Cancel" };
    readonly Stack<WizardPage> _history = new Stack<WizardPage>();
    WizardPage _selected;
    Icon _titleIcon;
    bool _started;

    public WizardControl()
    {
        Pages = new WizardPageCollection(this);
        _heading.Font = new Font(Font.FontFamily, 12f);
        _bar.Controls.AddRange(new Control[] { _cancel, _next, _back });
        Controls.AddRange(new Control[] { Content, _heading, _title, _bar });
        _back.Click += (s, e) => PreviousPage();
        _next.Click += (s, e) => NextPage();
        _cancel.Click += (s, e) => Cancel();
        Dock = DockStyle.Fill;
    }

    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    public WizardPageCollection Pages { get; }
    public WizardPage SelectedPage { get => _selected; set { if (value != null && value != _selected) Show(value, _selected, true); } }
    public string Title { get => _title.Text; set => _title.Text = value; }
    public Icon TitleIcon { get => _titleIcon; set { _titleIcon = value; _title.Image = value?.ToBitmap(); _title.ImageAlign = ContentAlignment.MiddleLeft; } }
    /// <summary>
    /// This value is only stored, and the stub draws the same plain layout whatever it is. In
    /// AeroWizard the classic style changes how the wizard is drawn.
    /// </summary>
    public WizardClassicStyle ClassicStyle { get; set; }
    /// <summary>
    /// These three flags are stored and never read in this stub. AeroWizard itself uses them to
    /// decide whether to copy the title and icon to the parent form and whether to show page
    /// progress on the taskbar button.
    /// </summary>
    public bool SuppressParentFormCaptionSync { get; set; }
    public bool SuppressParentFormIconSync { get; set; }
    public bool ShowProgressInTaskbarIcon { get; set; }
    public string CancelButtonText { get => _cancel.Text; set => _cancel.Text = value; }

    public event CancelEventHandler Cancelling;
    public event EventHandler Finished;

    public void BeginInit() { }
    public void EndInit() { }

    /// <summary>Starts on the first page once the wizard is shown (after the form's Load and Shown).</summary>
    protected override void OnVisibleChanged(EventArgs e)
    {
        base.OnVisibleChanged(e);
        if (_started || !Visible || !IsHandleCreated) return;
        _started = true;
        BeginInvoke((Action)(() => { if (_selected == null && Following(null) is WizardPage first) Show(first, null, false); }));
    }

    /// <summary>Commits the current page (unless skipCommit) and goes to nextPage, or the page that
    /// follows; on the last or a finish page, finishes.</summary>
    public void NextPage(WizardPage nextPage = null, bool skipCommit = false)
    {
        var cur = _selected;
        if (cur != null && !skipCommit && !cur.RaiseCommit()) return;
        if (nextPage == null && cur != null && (cur.IsFinishPage || Following(cur) == null)) { Finish(); return; }
        nextPage ??= Following(cur);
        if (nextPage != null) Show(nextPage, cur, true);
    }

    public void PreviousPage()
    {
        if (_history.Count == 0) return;
        Show(_history.Pop(), _selected, false);
    }

    WizardPage Following(WizardPage page)
    {
        var next = page?.NextPage;
        if (next == null)
        {
            int i = page == null ? 0 : Pages.IndexOf(page) + 1;
            while (i < Pages.Count && Pages[i].Suppress) i++;
            return i < Pages.Count ? Pages[i] : null;
        }
        return next.Suppress ? Following(next) : next;
    }

    void Show(WizardPage page, WizardPage previous, bool forward)
    {
        if (forward && previous != null) _history.Push(previous);
        if (previous != null) previous.Visible = false;
        _selected = page;
        page.Visible = true;
        page.RaiseInitialize(previous);
        UpdateChrome();
    }

    internal void UpdateChrome()
    {
        var p = _selected;
        if (p == null) return;
        _heading.Text = p.Text;
        _back.Enabled = _history.Count > 0 && p.AllowBack;
        _next.Text = p.IsFinishPage || Following(p) == null ? "&Finish" : "&Next";
        _next.Enabled = p.AllowNext;
        _next.Visible = p.ShowNext;
        _cancel.Enabled = p.AllowCancel;
    }

    void Finish()
    {
        Finished?.Invoke(this, EventArgs.Empty);
        var form = FindForm();
        if (form == null) return;
        if (form.Modal && form.DialogResult == DialogResult.None) form.DialogResult = DialogResult.OK;
        form.Close();
    }

    void Cancel()
    {
        var e = new CancelEventArgs();
        Cancelling?.Invoke(this, e);
        if (e.Cancel) return;
        var form = FindForm();
        if (form == null) return;
        // A modal form closes with its DialogResult; a form shown modeless is left to its own
        // Cancelling handler to close.
        if (!form.Modal) return;
        form.DialogResult = DialogResult.Cancel;
        form.Close();
    }
}
