/*
 * Four event-argument classes, each keeping the raw result array of a finished asynchronous call
 * beside the error, cancellation flag and user state handled by AsyncCompletedEventArgs. Their
 * constructors are internal, so only code inside this assembly creates them.
 */
using System;
using System.ComponentModel;

// Completed-event arguments of the generated delegates in 026 (CFDLib.CFDISolucionFactibleCancelarRetencionProduccion).
namespace CFDLib.CFDISolucionFactibleCancelarRetencionProduccion
{
    public class cancelarSectorPrimarioCompletedEventArgs : AsyncCompletedEventArgs
    {
        /// <summary>
        /// Stores the reference it is given without copying the array.
        /// </summary>
        private readonly object[] results;
        /// <summary>
        /// The exception, cancellation flag and user state go to the base class; only the results
        /// array is kept here.
        /// </summary>
        internal cancelarSectorPrimarioCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }

    /// <summary>
    /// Same pattern as above, for the asynchronous cancellation request operation.
    /// </summary>
    public class enviarSolicitudCancelacionAsincronoCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;
        internal enviarSolicitudCancelacionAsincronoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }

    /// <summary>
    /// Same pattern, for the synchronous-named cancellation request operation.
    /// </summary>
    public class enviarSolicitudCancelacionCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;
        internal enviarSolicitudCancelacionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }

    /// <summary>
    /// Same pattern, for the asynchronous cancellation status query.
    /// </summary>
    public class getStatusCancelacionAsincronaCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;
        internal getStatusCancelacionAsincronaCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
}
