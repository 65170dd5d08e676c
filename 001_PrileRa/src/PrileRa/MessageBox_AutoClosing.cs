/*
 * Shows a standard message box that closes itself after a timeout. ShowA runs the private
 * constructor, which starts a one-shot thread-pool timer and then blocks in MessageBox.Show; when
 * the timer fires, the callback finds the dialog by its caption and sends it a close message.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace PrileRa
{
    // MessageBox_AutoClosing.ShowA("Message", "MessageBox AutoClosing", MessageBoxButtons.OK, MessageBoxIcon.Information, 1000);
    public class MessageBox_AutoClosing
    {
        private System.Threading.Timer _timeoutTimer;
        private string _caption;

        [DllImport("user32.dll", SetLastError = true)]
        private static extern IntPtr FindWindow(string lpClassName, string lpWindowName);

        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        private static extern IntPtr SendMessage(IntPtr hWnd, uint Msg, IntPtr wParam, IntPtr lParam);

        private const int WM_CLOSE = 0x0010;

        // Private constructor, used by the static method
        private MessageBox_AutoClosing(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, int timeout)
        {
            if (caption == "")
            {
                caption = Application.ProductName;
            }

            // The underscore prefix gives the dialog the exact caption that the callback later
            // searches for with FindWindow.
            _caption = "_" + caption;
            // The timeout is in milliseconds, and Infinite as the period makes the timer fire only
            // once.
            _timeoutTimer = new System.Threading.Timer(OnTimerElapsed,
                null, timeout, System.Threading.Timeout.Infinite);

            // Show message box
            MessageBox.Show(text, _caption, buttons, icon);
        }

        // This static method has the same calling sequence
        // as the native "MessageBox.Show()" method
        public static void ShowA(string text, string caption,
            MessageBoxButtons buttons, MessageBoxIcon icon, int timeout)
        {
            new MessageBox_AutoClosing(text, caption, buttons, icon, timeout);
        }

        // Callback method
        private void OnTimerElapsed(object state)
        {
            // Searches for the standard dialog window class with the prefixed caption; if the user
            // already closed the box, the handle is zero and no message is sent.
            IntPtr mbWnd = FindWindow("#32770", _caption);
            Console.WriteLine(mbWnd);
            if (mbWnd != IntPtr.Zero)
            {
                SendMessage(mbWnd, WM_CLOSE, IntPtr.Zero, IntPtr.Zero);
            }
            _timeoutTimer.Dispose();
        }
    }
}
