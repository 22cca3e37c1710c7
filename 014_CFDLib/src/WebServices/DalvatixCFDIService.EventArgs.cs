/*
 * Completion arguments for the four asynchronous registry calls. Each class keeps the raw result
 * array and exposes its first element through Result, cast to bool or string.
 */
using System;
using System.ComponentModel;

// Completed-event arguments of the generated delegates in 026 (CFDLib.DalvatixCFDIService).
namespace CFDLib.DalvatixCFDIService
{
    public class RegisterCFDICompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;
        internal RegisterCFDICompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
        /// <summary>
        /// RaiseExceptionIfNecessary runs before the cast. It throws a TargetInvocationException
        /// wrapping Error when the call failed, or an InvalidOperationException when the call was
        /// cancelled, so Result can only return a value for a successful call.
        /// </summary>
        public bool Result { get { RaiseExceptionIfNecessary(); return (bool)results[0]; } }
    }

    public class PuedeTimbrarCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;
        /// <summary>
        /// userState is the token the caller supplied when starting the call, and it is returned
        /// through UserState.
        /// </summary>
        internal PuedeTimbrarCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
        public string Result { get { RaiseExceptionIfNecessary(); return (string)results[0]; } }
    }

    public class CancelaCFDICompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;
        internal CancelaCFDICompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
        public bool Result { get { RaiseExceptionIfNecessary(); return (bool)results[0]; } }
    }

    public class GetPACByCFDICompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;
        internal GetPACByCFDICompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { this.results = results; }
        public string Result { get { RaiseExceptionIfNecessary(); return (string)results[0]; } }
    }
}
