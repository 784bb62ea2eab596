using System;

namespace Syteren.HtmlCaptureNet
{
    /// <summary>
    /// Represents an HtmlCaptureNet specific exception.
    /// </summary>
    public class HtmlCaptureException: Exception
    {
        /// <summary>
        /// Initializes a new instance of the HtmlCaptureException class.
        /// </summary>
        public HtmlCaptureException() : base() { }

        /// <summary>
        /// Initializes a new instance of the HtmlCaptureException class with a specified error message.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        public HtmlCaptureException(string message) : base(message) { }

        /// <summary>
        /// Initializes a new instance of the HtmlCaptureException class with a specified error message
        /// and a reference to the inner exception that is the cause of this exception.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        /// <param name="inner">The exception that is the cause of the current exception, or a null reference
        /// if no inner exception is specified.</param>
        public HtmlCaptureException(string message, Exception inner) : base(message, inner) { }
    }
}
