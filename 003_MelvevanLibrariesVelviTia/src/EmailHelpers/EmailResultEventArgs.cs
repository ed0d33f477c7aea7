/*
 * Result passed to email completion handlers: a success flag and a message.
 */
using System;

namespace Melvevan.Libraries.VelviTia.EmailHelpers
{
    public class EmailResultEventArgs : EventArgs
    {
        public bool Status { get; set; }

        public string Message { get; set; }
    }
}
