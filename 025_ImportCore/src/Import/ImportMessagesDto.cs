/*
 * Holds an import message's title and content, plus a counter that advances itself and a percent
 * progress derived from it.
 */
using System;

namespace ImportCore.Import
{
    public class ImportMessagesDto
    {
        public string Title { get; set; }
        public string Content { get; set; }
        private int _Counter = 1;

        public int Counter
        {
            // Each read returns the current value and then increments it.
            get { return _Counter++; }
            set { _Counter = value; }
        }

        public int Total { get; set; }
        private int _Progress;

        public int Progress
        {
            // Recomputed on every read from the next counter value, so counter 5 of total 20 gives
            // 25.
            get { _Progress = (int)Math.Round(((double)(this._Counter*100) / (double)this.Total)); return _Progress; }
            set { _Progress = value; }
        }

    }
}
