using System;

using GBasic;
using System.Windows.Forms;
using System.Drawing;

namespace CheckAccount
{
    static class Helper
    {

        /// <summary>
        /// Va lire le fichier de configuration <paramref name="config"/>.
        /// </summary>
        /// <param name="config">Fichier de configuration</param>
        /// <param name="section">Section à lire</param>
        /// <param name="key">Clé à lire</param>
        /// <param name="defaultValue">Valeur par défaut</param>
        /// <returns>Valeur lue</returns>
        public static string ConfigReadString(GConfig config, string section, string key, string defaultValue = "")
        {
            string result = null;
            bool notfound = false;

            // Only the value is returned; notfound is dropped, so a missing key looks the same as
            // one holding the default.
            config.ReadString(section, key, defaultValue, ref result, ref notfound);
            return result;
        }


        /// <summary>
        /// Add "Copy" context menu to rich text box control 
        /// </summary>
        /// <param name="rtb">rich text box control</param>
        public static void AddContextMenu(this RichTextBox rtb)
        {
            // An existing menu is kept, so calling this twice adds no second menu.
            if (rtb.ContextMenuStrip == null)
            {
                ContextMenuStrip cms = new ContextMenuStrip() { ShowImageMargin = false };

                ToolStripMenuItem ti1 = new ToolStripMenuItem("Copier");

                ti1.Click += delegate (object sender, EventArgs ev)
                {
                    // With no selection, or only whitespace selected, the whole text is copied.
                    var text = string.IsNullOrWhiteSpace(rtb.SelectedText) ? rtb.Text : rtb.SelectedText;
                    if (string.IsNullOrEmpty(text))
                        return;
                    // Line breaks inside the box are "\n"; they become Environment.NewLine so
                    // pasted text keeps its lines.
                    Clipboard.SetText(text.Replace("\n", Environment.NewLine), TextDataFormat.Text);
                };

                cms.Items.Add(ti1);

                rtb.ContextMenuStrip = cms;
            }
        }

        /// <summary>
        /// Append text to the rich text box with color. auto next line
        /// </summary>
        /// <param name="box">rich text box control</param>
        /// <param name="text">text to add</param>
        /// <param name="color">text color</param>
        public static void AppendText(RichTextBox box, string text, Color color)
        {
            // The colour set here applies to the text appended just after it.
            box.SelectionColor = color;
            box.AppendText(string.Format("{0}{1}", text, Environment.NewLine));
        }

    }
}
