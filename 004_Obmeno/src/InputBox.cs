/*
 * Builds a modal text prompt in code and returns the outcome as an InputBoxResult. The OK button,
 * and Enter through AcceptButton, runs the optional validating handler and closes the box only
 * when the handler leaves Cancel false. The Cancel button and Esc close it directly through
 * CancelButton.
 */
namespace Obmeno
{
    /// <summary>
    /// Asks for one line of text. A validating handler can refuse the text (Cancel), which keeps the
    /// box open.
    /// </summary>
    public static class InputBox
    {
        public static InputBoxResult Show(string prompt, string title, string defaultResponse, EventHandler<InputBoxValidatingArgs> validating = null)
        {
            using (var frm = new Form { Text = title, FormBorderStyle = FormBorderStyle.FixedDialog, MinimizeBox = false, MaximizeBox = false,
                StartPosition = FormStartPosition.CenterParent, ClientSize = new Size(400, 110), ShowInTaskbar = false })
            {
                var txt = new TextBox { Text = defaultResponse, Location = new Point(10, 35), Size = new Size(380, 23) };
                var btnOK = new Button { Text = "OK", Location = new Point(230, 75), Size = new Size(75, 25) };
                var btnCancel = new Button { Text = "Cancel", Location = new Point(315, 75), Size = new Size(75, 25), DialogResult = DialogResult.Cancel };
                // Setting frm.DialogResult is what ends a modal ShowDialog. btnOK has no
                // DialogResult of its own, so a refused text leaves the box open. A refusal with a
                // null or empty Message is silent.
                btnOK.Click += (s, e) =>
                {
                    var args = new InputBoxValidatingArgs { Text = txt.Text };
                    validating?.Invoke(frm, args);
                    if (!args.Cancel) frm.DialogResult = DialogResult.OK;
                    else if (!string.IsNullOrEmpty(args.Message)) MessageBox.Show(args.Message, title);
                };
                frm.Controls.AddRange(new Control[] { new Label { Text = prompt, Location = new Point(10, 10), Size = new Size(380, 20) }, txt, btnOK, btnCancel });
                frm.AcceptButton = btnOK;
                frm.CancelButton = btnCancel;
                // On Cancel, Esc or the close box, the result carries the defaultResponse passed
                // in rather than whatever was typed, so Text is never null-surprising to a caller
                // that passed a default.
                bool ok = frm.ShowDialog() == DialogResult.OK;
                return new InputBoxResult { OK = ok, Text = ok ? txt.Text : defaultResponse };
            }
        }
    }

    /// <summary>What InputBox.Show returns: whether OK was chosen, and the text.</summary>
    public class InputBoxResult
    {
        public bool OK { get; set; }
        public string Text { get; set; }
    }

    /// <summary>The text entered; set Cancel (and a Message) to refuse it.</summary>
    public class InputBoxValidatingArgs : EventArgs
    {
        public string Text { get; set; }
        public string Message { get; set; }
        public bool Cancel { get; set; }
    }
}
