/*
 * Runs an external keyboard program while any text box on a registered form has focus, and kills
 * it when focus leaves. HandleForm walks the form's control tree, wiring Enter and Leave on each
 * TextBoxBase, and closing the form hides the keyboard and removes that wiring. Show, Hide and
 * IsOpen share one static process field, so only one keyboard process is tracked at a time.
 */
using System;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace TouchKeyboard
{
    public static class TouchKeyboard
    {
        /// <summary>
        /// The keyboard process, or null after Hide; IsOpen checks only this field, not whether the
        /// process is still alive.
        /// </summary>
        static Process _process;

        #region Use the windows on-screen touch keyboard 

        [DllImport("user32.dll")]
        private static extern bool SetForegroundWindow(IntPtr hWnd);



        /// <summary>
        /// Takes a Windows Forms Form and attaches an event handler to all its controls
        /// This allows the Keyboard to be opened and closed when controls are in focus
        /// </summary>
        /// <param name="form"></param>
        public static void HandleForm(Form form)
        {
            AttachHandlers(form.Controls);

            form.FormClosing += Form_FormClosing;
        }

        static void Form_FormClosing(object sender, FormClosingEventArgs e)
        {
            Hide();

            // The sender is the form that HandleForm subscribed to.
            var form = (Form)sender;
            DetachHandlers(form.Controls);

            form.FormClosing -= Form_FormClosing;
        }

        static void AttachHandlers(Control.ControlCollection controls)
        {
            if (controls == null)
            {
                return;
            }

            foreach (Control c in controls)
            {
                if (c is TextBoxBase)
                {
                    c.Enter += Control_Enter;
                    c.Leave += Control_Leave;

                }

                // Recursion reaches text boxes nested inside panels or group boxes, because every
                // child collection is searched whatever its parent's type.
                AttachHandlers(c.Controls);
            }
        }

        static void DetachHandlers(Control.ControlCollection controls)
        {
            if (controls == null)
            {
                return;
            }

            foreach (Control c in controls)
            {
                if (c is TextBoxBase)
                {
                    c.Enter -= Control_Enter;
                    c.Leave -= Control_Leave;

                }

                DetachHandlers(c.Controls);
            }
        }

        static void Control_Leave(object sender, EventArgs e)
        {
            Hide();
        }

        static void Control_Enter(object sender, EventArgs e)
        {
            Show();

            var timer = new Timer();
            // Show has already waited for input idle; the UI thread then blocks a further half
            // second before the timer is armed.
            _process.WaitForInputIdle();
            System.Threading.Thread.Sleep(500);
            // Runs once, then reactivates the focused control's form so typing goes to the form
            // and not to the keyboard window.
            timer.Tick += (s, ev) =>
            {
                timer.Stop();
                timer = null;

                //Return focus to the active control
                ((Control)sender).FindForm().Activate();
            };
            timer.Start();
        }

        /// <summary>
        /// Whether the keyboard is open or not
        /// </summary>
        public static bool IsOpen
        {
            get
            {
                return _process != null;
            }
        }

        /// <summary>
        /// Starts the on-screen keyboard
        /// </summary>
        public static void Show()
        {
            _process = new Process();
            _process.StartInfo.FileName = "OpenKeyboard.exe";

            _process.Start();
            _process.WaitForInputIdle();
            SetForegroundWindow(_process.MainWindowHandle);
        }

        /// <summary>
        /// Shuts down the on-screen keyboard if it is running
        /// </summary>
        public static void Hide()
        {
            try
            {
                // Kill throws if the field is null or the process has exited; the empty catch lets
                // Hide run when nothing is open.
                _process.Kill();
            }
            catch (Exception) { }

            if (_process != null)
            {
                _process.Dispose();
            }
            // Clearing the field makes IsOpen false.
            _process = null;
        }
        #endregion
    }
}
