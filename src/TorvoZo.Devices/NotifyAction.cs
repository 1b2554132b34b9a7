/*
 * Event argument types for progress notifications. The base records the sender and the local time
 * at construction; the preheat variant carries a plain percentage, and the download variant maps a
 * download stage plus the progress within that stage to an overall percentage.
 */
using System;
using TorvoZo.Common;

namespace TorvoZo.Devices
{
    public class NotifySentEventArgs : EventArgs
    {
        readonly DateTime time;
        readonly object source;

        public NotifySentEventArgs(object source)
        {
            time = DateTime.Now;
            this.source = source;
        }
    }

    public class PreheatNotifyEventArgs : NotifySentEventArgs
    {
        private readonly double _percentageDone;

        public PreheatNotifyEventArgs(object source, double percentageDone)
            : base(source)
        {
            _percentageDone = percentageDone;
        }

        public double PercentageDone
        {
            get { return _percentageDone; }
        }
    }

    public class DownloadNotifyEventArgs : NotifySentEventArgs
    {
        public enum State
        {
            Enter, Download, Reconnect, Exit, ManualSwitchOn, Erasing
        }

        private readonly State _state;
        private readonly double _statePercentage;

        public DownloadNotifyEventArgs(object source, State state, double percentage)
            : base(source)
        {
            _state = state;
            _statePercentage = percentage;
        }

        public State DownloadState
        {
            get { return _state; }
        }

        public double StatePercentage
        {
            get { return _statePercentage; }
        }

        public double PercentageDone
        {
            get
            {
                double percentage = 0;

                // With a stage percentage of 0 to 100, Enter covers 0 to 10, Download 10 to 90 and
                // Reconnect 90 to 100; for example Download at 50 gives 10 + 40 = 50. Exit is
                // fixed at 100, while ManualSwitchOn and Erasing match no case and report 0.
                switch (_state)
                {
                    case State.Enter:
                        percentage = 0 + (_statePercentage * 0.1);
                        break;
                    case State.Download:
                        percentage = 10 + (_statePercentage * 0.8);
                        break;
                    case State.Reconnect:
                        percentage = 90 + (_statePercentage * 0.1);
                        break;
                    case State.Exit:
                        percentage = 100;
                        break;
                }
                
                return percentage;
            }
        }
    }
}
