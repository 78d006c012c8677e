using System;
using System.Linq;
using System.Windows.Forms;

namespace SyvoRix.Tests
{
    internal static class ModalWindows
    {
        /// <summary>
        /// Runs the action; each modal window that it shows (a dialog, a message box) is handed to the answer, if one
        /// is given, and closed. Gives the last one's title.
        /// </summary>
        public static string Answering(Action action, Action<Form> answer = null)
        {
            string title = null;
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal && f.Visible);
                if (form == null)
                    return;
                title = form.Text;
                answer?.Invoke(form);
                if (form.Visible)
                    form.Close();
            };
            timer.Start();
            action();
            timer.Dispose();
            return title;
        }
    }
}
