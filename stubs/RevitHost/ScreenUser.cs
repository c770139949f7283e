// STAND-IN FOR THE HOST (Autodesk Revit): the user in front of the screen. Windows the
// add-in opens are real WinForms windows (under Xvfb here); when a modal one opens, this
// prints what it shows and takes the user's answer from a line of input:
//   - a folder browser: the path of the folder to pick (walked to through its tree, then OK);
//   - a file dialog: the path of the file (typed into its file name box, then Open);
//   - any other window: the text (or, where texts repeat, the name) of the button to click, or
//     "[x] text" to tick the check box, radio button or list item of that text, or
//     "name=text" to type text into the box of that name (the window lists them).
// A window takes answers until it closes. End of input closes the window as its close box does.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace RevitHost
{
    public sealed class ScreenUser : IDisposable
    {
        private readonly TextReader _answers;
        private readonly TextWriter _log;
        private readonly HashSet<Form> _seen = new HashSet<Form>();

        public ScreenUser(TextReader answers, TextWriter log)
        {
            _answers = answers;
            _log = log;
            Application.Idle += OnIdle;
        }

        public void Dispose()
        {
            Application.Idle -= OnIdle;
        }

        private void OnIdle(object sender, EventArgs e)
        {
            Form form = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible);
            if (form == null)
            {
                return;
            }
            object dialog = form.GetType().GetField("owner", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(form);
            FileDialog files = dialog as FileDialog;
            if (dialog == null && new System.Diagnostics.StackTrace().GetFrames().Any(f => f.GetMethod()?.DeclaringType == typeof(CommonDialog)))
            {
                // a dialog was answered and is closing: the add-in has not had its answer yet
                return;
            }
            TreeView tree = All(form).OfType<TreeView>().FirstOrDefault();
            if (_seen.Add(form))
            {
                FieldInfo text = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
                _log.WriteLine("[screen] window '" + form.Text + "'" + (text == null ? "" : ": " + text.GetValue(form)) +
                    " buttons: " + string.Join(", ", All(form).OfType<Button>().Select(b => b.Text +
                        (All(form).OfType<Button>().Count(o => o.Text == b.Text) > 1 ? " (" + b.Name + ")" : ""))));
                Describe(form);
            }
            string answer = _answers.ReadLine();
            if (answer == null)
            {
                _log.WriteLine("[user] closes the window");
                form.Close();
                return;
            }
            _log.WriteLine("[user] " + answer);
            if (tree != null && tree.Nodes.Count > 0 && form.AcceptButton != null)
            {
                TreeNode node = FindFolder(tree, answer.Trim());
                if (node == null)
                {
                    _log.WriteLine("[screen] no such folder in the tree; the user cancels");
                    form.Close();
                    return;
                }
                tree.SelectedNode = node;
                ((Button)form.AcceptButton).PerformClick();
                return;
            }
            if (files != null)
            {
                ((ComboBox)typeof(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(files)).Text = answer.Trim();
                ((Button)form.AcceptButton).PerformClick();
                return;
            }
            if (answer.StartsWith("[x] ") || answer.Contains("="))
            {
                if (!Fill(form, answer))
                {
                    _log.WriteLine("[screen] no such box or item");
                }
                return;
            }
            Button button = All(form).OfType<Button>().FirstOrDefault(b => b.Text.Replace("&", "") == answer.Trim() || b.Name == answer.Trim());
            if (button == null)
            {
                _log.WriteLine("[screen] no such button; the user closes the window");
                form.Close();
                return;
            }
            button.PerformClick();
        }

        // walks a folder browser's tree to the folder as a user does: "My Computer", a drive, then each folder name
        private static TreeNode FindFolder(TreeView tree, string path)
        {
            string[] parts = Path.GetFullPath(path).Split(new[] { Path.DirectorySeparatorChar }, StringSplitOptions.RemoveEmptyEntries);
            foreach (TreeNode computer in tree.Nodes[0].Nodes.Cast<TreeNode>().Where(n => n.Text == "My Computer"))
            {
                computer.Expand();
                foreach (TreeNode drive in computer.Nodes)
                {
                    TreeNode node = drive;
                    foreach (string part in parts)
                    {
                        node.Expand();
                        node = node.Nodes.Cast<TreeNode>().FirstOrDefault(n => n.Text == part);
                        if (node == null)
                        {
                            break;
                        }
                    }
                    if (node != null)
                    {
                        return node;
                    }
                }
            }
            return null;
        }

        // what the user sees to fill in: boxes to tick, lists and text boxes
        private void Describe(Form form)
        {
            foreach (Control c in All(form).Where(c => c.Visible))
            {
                if (c is CheckBox || c is RadioButton)
                {
                    _log.WriteLine("[screen]   [" + (((c as CheckBox)?.Checked ?? ((RadioButton)c).Checked) ? "x" : " ") + "] " + c.Text);
                }
                else if (c is ListBox)
                {
                    ListBox l = (ListBox)c;
                    _log.WriteLine("[screen]   list " + c.Name + ": " + string.Join(", ", l.Items.Cast<object>().Select(l.GetItemText)));
                }
                else if ((c is TextBox && !((TextBox)c).ReadOnly) || c is ComboBox)
                {
                    _log.WriteLine("[screen]   " + NameOf(c) + "=" + c.Text);
                }
            }
        }

        private static bool Fill(Form form, string answer)
        {
            if (answer.StartsWith("[x] "))
            {
                string label = answer.Substring(4).Trim();
                foreach (Control c in All(form).Where(c => c.Visible && c.Enabled))
                {
                    if ((c is CheckBox || c is RadioButton) && c.Text.Replace("&", "") == label)
                    {
                        if (c is CheckBox) ((CheckBox)c).Checked = true; else ((RadioButton)c).Checked = true;
                        return true;
                    }
                    ListBox l = c as ListBox;
                    int i = l == null ? -1 : l.Items.Cast<object>().Select(l.GetItemText).ToList().IndexOf(label);
                    if (i >= 0)
                    {
                        if (l is CheckedListBox) ((CheckedListBox)l).SetItemChecked(i, true); else l.SetSelected(i, true);
                        return true;
                    }
                }
                return false;
            }
            int eq = answer.IndexOf('=');
            Control box = All(form).FirstOrDefault(c => NameOf(c) == answer.Substring(0, eq).Trim() && (c is TextBox || c is ComboBox));
            if (box != null)
            {
                box.Text = answer.Substring(eq + 1);
            }
            return box != null;
        }

        // a box the window made without a name goes by its tag
        private static string NameOf(Control c)
        {
            return c.Name != "" ? c.Name : Convert.ToString(c.Tag);
        }

        private static IEnumerable<Control> All(Control parent)
        {
            foreach (Control c in parent.Controls)
            {
                yield return c;
                foreach (Control k in All(c))
                {
                    yield return k;
                }
            }
        }
    }
}
