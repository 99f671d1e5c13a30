/*
 * Carries either a text message or an exception to the driver's OnError handlers, and exposes both
 * to COM through IErrorEventArgs. Only the driver creates instances, through the internal
 * constructors, and each constructor sets exactly one of the two fields.
 */
namespace GALVONIA.WaiterKey
{
    using System;
    using System.Runtime.InteropServices;

    [Guid("DDC2E39A-3216-41AB-AA2D-F8693A4D0E36"), ClassInterface(ClassInterfaceType.None)]
    public class ErrorEventArgs : EventArgs, IErrorEventArgs
    {
        private string m_msg;
        private Exception m_exception;

        internal ErrorEventArgs(string message)
        {
            m_msg = message;
        }

        internal ErrorEventArgs(Exception exception)
        {
            m_exception = exception;
        }

        public string Message
        {
            get
            {
                // Falls back to the exception's own message when the args were built from an
                // exception, and returns null when neither field is set.
                if (m_msg == null && m_exception != null)
                    return m_exception.Message;
                else
                    return m_msg;
            }
        }

        public Exception Exception
        {
            get
            {
                return m_exception;
            }
        }

        public override string ToString()
        {
            // Prefers the exception's full text, with type and stack trace, over the plain
            // message.
            if (m_exception != null)
                return this.m_exception.ToString();
            else if (m_msg != null)
                return m_msg;
            else return base.ToString();
        }
    }
}
