/*
 * Completion arguments for the asynchronous stamping and cancellation calls of a test service.
 * Every class passes the error, the cancellation flag and the user state to
 * AsyncCompletedEventArgs and keeps the untyped result array privately.
 */
using System;
using System.ComponentModel;

// Completed-event arguments of the generated delegates in 026 (CFDLib.CFDISolucionFactibleTest).
namespace CFDLib.CFDISolucionFactibleTest
{
    public class cancelarBase64CompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;
        /// <summary>
        /// The field is assigned the caller's array reference, not a copy, so changing that array
        /// after construction changes what this instance holds.
        /// </summary>
        internal cancelarBase64CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }

    public class cancelarCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;
        internal cancelarCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }

    public class enviarSolicitudCancelacionCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;
        internal enviarSolicitudCancelacionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }

    public class timbrarBase64CompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;
        /// <summary>
        /// Same pattern as the classes above: results is not checked, so a null array is stored as
        /// null.
        /// </summary>
        internal timbrarBase64CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }

    public class timbrarCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;
        internal timbrarCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
}
