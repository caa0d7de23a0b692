// Stand-in for the phone's message window (Microsoft.WindowsCE.Forms.MessageWindow and Message).
// A hidden control owns the handle; PostMessage, callable from any thread, queues the message to
// that control's thread, where the WinForms message loop hands it to WndProc. The table of windows
// holds them weakly: as with a real window handle, it does not keep its owner alive.
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Microsoft.WindowsCE.Forms
{
    public struct Message
    {
        private IntPtr m_hWnd;
        private int m_msg;
        private IntPtr m_wParam;
        private IntPtr m_lParam;

        public static Message Create(IntPtr hWnd, int msg, IntPtr wParam, IntPtr lParam)
        {
            Message m = new Message();
            m.m_hWnd = hWnd;
            m.m_msg = msg;
            m.m_wParam = wParam;
            m.m_lParam = lParam;
            return m;
        }

        public IntPtr HWnd { get { return m_hWnd; } }
        public int Msg { get { return m_msg; } }
        public IntPtr WParam { get { return m_wParam; } }
        public IntPtr LParam { get { return m_lParam; } }
    }

    public class MessageWindow : IDisposable
    {
        private static Dictionary<IntPtr, WeakReference> m_windows = new Dictionary<IntPtr, WeakReference>();
        private Control m_control;
        private IntPtr m_hWnd;

        public MessageWindow()
        {
            m_control = new Control();
            m_control.CreateControl();
            m_hWnd = m_control.Handle;
            lock (m_windows)
            {
                m_windows[m_hWnd] = new WeakReference(this);
            }
        }

        public IntPtr Hwnd
        {
            get { return m_hWnd; }
        }

        protected virtual void WndProc(ref Message m)
        {
        }

        /// <summary>
        /// Queues the message for the window it names; a message for no live window is dropped.
        /// </summary>
        public static void PostMessage(ref Message m)
        {
            WeakReference entry;
            MessageWindow window;
            lock (m_windows)
            {
                if (!m_windows.TryGetValue(m.HWnd, out entry) || (window = (MessageWindow)entry.Target) == null)
                    return;
            }
            Message posted = m;
            try
            {
                window.m_control.BeginInvoke(new MethodInvoker(delegate { window.Deliver(posted); }));
            }
            catch (InvalidOperationException)
            {
                // the window was destroyed meanwhile
            }
        }

        private void Deliver(Message m)
        {
            if (m_control != null)
                WndProc(ref m);
        }

        public void Dispose()
        {
            lock (m_windows)
            {
                m_windows.Remove(m_hWnd);
            }
            if (m_control != null)
                m_control.Dispose();
            m_control = null;
        }
    }
}
