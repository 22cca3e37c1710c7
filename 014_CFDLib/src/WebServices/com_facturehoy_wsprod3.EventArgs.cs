/*
 * Argument types for the completed events of two asynchronous web service calls. Each stores the
 * raw result array it is given and passes exception, cancellation flag and user state to
 * AsyncCompletedEventArgs.
 */
using System;
using System.ComponentModel;

// Completed-event arguments of the generated delegates in 026 (CFDLib.com.facturehoy.wsprod3).
namespace CFDLib.com.facturehoy.wsprod3
{
    public class CodigoConfirmacionCompletedEventArgs : AsyncCompletedEventArgs
    {
        /// <summary>
        /// Result array of the completed call, kept exactly as handed to the constructor.
        /// </summary>
        private readonly object[] results;
        internal CodigoConfirmacionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }

    public class EmitirTimbrarCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;
        internal EmitirTimbrarCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
}
