/*
 * Runs a one-shot watchdog: once started, it invokes the callback a single time if the timeout
 * passes without another Reset. Reset records the current time and then stops and restarts the
 * timer, so the countdown starts again from the full timeout. Start and Stop attach and detach the
 * Elapsed handler, and Start removes it before adding it so repeated calls keep one subscription.
 * The elapsed and reset paths both log the time since the last Reset.
 */
using System;
using System.Diagnostics;
using System.Timers;
using Obdedex.BuildingBlocks.Serial.Contract;

namespace Obdedex.BuildingBlocks.Serial
{
    public class ManualResetTimer : IManualResetTimer, IDisposable
    {
        private static readonly TraceSource Log = Logger.Default;
        private readonly TimeSpan _timeout;
        private readonly Action<ElapsedEventArgs> _elapsedCallback;
        private readonly Timer _timer;
        /// <summary>
        /// Stays DateTime.MinValue until the first Reset; both logging paths treat that value as
        /// zero elapsed time.
        /// </summary>
        private DateTime _lastResetCall;
        private bool _disposedValue;

        public ManualResetTimer(TimeSpan timeout, Action<ElapsedEventArgs> elapsedCallback)
        {
            _timeout = timeout;
            _elapsedCallback = elapsedCallback;
            // AutoReset false makes each Start produce at most one Elapsed event; only another
            // Start or Reset arms it again.
            _timer = new Timer
            {
                Interval = _timeout.TotalMilliseconds,
                AutoReset = false
            };
        }

        private void OnTimerElapsed(object s, ElapsedEventArgs e)
        {
            Log.TraceEvent(TraceEventType.Warning, 0, "ManualResetTimer Elapsed");
            // For example, if the last Reset was 250 ms ago, the warning reports 250.0 ms.
            TimeSpan timeSinceLastReset = _lastResetCall == DateTime.MinValue ? TimeSpan.Zero : (DateTime.Now - _lastResetCall);

            Log.TraceEvent(TraceEventType.Warning, 0, $"Timeout reached! Timespan since last reset: {timeSinceLastReset.TotalMilliseconds:F1} ms");
            _elapsedCallback?.Invoke(e);
        }

        public void Start()
        {
            _timer.Elapsed -= OnTimerElapsed;
            _timer.Elapsed += OnTimerElapsed;
            _timer.Enabled = true;
            _timer.Interval = _timeout.TotalMilliseconds;
            _timer.Enabled = false;
            _timer.Start();
        }

        public void Stop()
        {
            _timer.Stop();
            _timer.Elapsed -= OnTimerElapsed;
        }

        public void Reset()
        {
            // Logging runs before _lastResetCall is updated, so it measures against the previous
            // reset.
            LogReset();
            _lastResetCall = DateTime.Now;
            Stop();
            Start();
        }

        private void LogReset()
        {
            // The timing values are computed only when the switch is at ActivityTracing or a more
            // verbose level.
            if (Log.Switch.Level >= SourceLevels.ActivityTracing)
            {
                var timeSinceLastReset = _lastResetCall == DateTime.MinValue ? TimeSpan.Zero : (DateTime.Now - _lastResetCall);
                // NaN marks "no earlier reset". Example: with a 1000 ms timeout and the last reset
                // 300 ms ago, the log shows 300.0, 1000.0 and 700.0 ms.
                var timeSinceLastResetWithNaN = timeSinceLastReset == TimeSpan.Zero ? double.NaN : timeSinceLastReset.TotalMilliseconds;
                Log.TraceEvent(TraceEventType.Resume, 0, "Timespan since last reset: {0:F1} ms - Timeout: {1:F1} ms - Reaching Timeout in: {2:F1} ms", timeSinceLastResetWithNaN, _timeout.TotalMilliseconds, _timeout.TotalMilliseconds - timeSinceLastReset.TotalMilliseconds);
            }
        }

        protected virtual void Dispose(bool disposing)
        {
            if (!_disposedValue)
            {
                if (disposing)
                {
                    // Dispose stops a running timer before releasing it, so no further Elapsed
                    // callback is started from it.
                    if (_timer.Enabled)
                    {
                        _timer.Stop();
                    }
                    _timer.Dispose();
                }
                _disposedValue = true;
            }
        }

        public void Dispose()
        {
            // Do not change this code. Put cleanup code in 'Dispose(bool disposing)' method
            Dispose(disposing: true);
            GC.SuppressFinalize(this);
        }
    }
}
