using System;

namespace Syteren.HtmlCaptureNet
{
    /// <summary>
    /// Event arguments for the CompleteEventHandler event.
    /// </summary>
    public class CompleteEventArgs : EventArgs
    {
        /// <summary>
        /// Set once at construction. The constructor is internal, so only this assembly creates
        /// these arguments, and Status is read-only.
        /// </summary>
        private Status status;

        /// <summary>
        /// Creates an instance of CompleteEventArgs.
        /// </summary>
        internal CompleteEventArgs(Status status)
            : base()
        {
            this.status = status;
        }

        /// <summary>
        /// Gets the status of the document capture operation.
        /// </summary>
        public Status Status
        {
            get
            {
                return this.status;
            }
        }
    }
}
