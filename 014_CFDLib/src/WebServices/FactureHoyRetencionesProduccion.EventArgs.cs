/*
 * Completion arguments for two asynchronous calls of the production retention service. Each
 * constructor forwards the error, the cancellation flag and the user state to
 * AsyncCompletedEventArgs and keeps the result array privately, by reference.
 */
using System;
using System.ComponentModel;

// Completed-event arguments of the generated delegates in 026 (CFDLib.FactureHoyRetencionesProduccion).
namespace CFDLib.FactureHoyRetencionesProduccion
{
    public class EmitirTimbrarRetencionesCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;
        internal EmitirTimbrarRetencionesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }

    public class verificaExistenteCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;
        internal verificaExistenteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
    }
}
