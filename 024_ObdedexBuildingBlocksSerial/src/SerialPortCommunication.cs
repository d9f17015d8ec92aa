/*
 * Wraps a serial port obtained from a provider, sending lines and raising DataReceived with text
 * read up to a CRLF terminator. Open takes a port, subscribes the receive handler and opens it. In
 * active-connection mode, Open also starts a watchdog timer that each incoming chunk resets; if
 * the timer expires, ExceptionOccurredEvent is raised with a TimeoutException. Read errors go to
 * ExceptionOccurredEvent when it has handlers and are rethrown otherwise. Close unsubscribes,
 * stops the timer, drains pending input and closes the port on a task that is waited on for at
 * most SerialReadTimeout. Dispose also disposes the timer, so after Close alone the object can be
 * opened again.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.IO.Ports;
using System.Threading.Tasks;
using System.Timers;
using Obdedex.BuildingBlocks.Serial.Contract;

namespace Obdedex.BuildingBlocks.Serial
{
    public class SerialPortCommunication : ISerialPortCommunication, IDisposable
    {
        /// <summary>
        /// Incoming text is gathered until it ends with this sequence, and the terminator stays in
        /// the raised data.
        /// </summary>
        private const string LineTerminator = "\r\n";
        private static readonly TraceSource Log = Logger.Default;
        private readonly ISerialPortProvider _portProvider;
        private readonly CommunicationSettings _communicationSettings;
        private readonly IManualResetTimer _dataReceivedTimeoutTimer;
        private bool _isActiveConnection;
        private ISerialPort _port;

        public event EventHandler<DataEventArgs> DataReceived;
        public event EventHandler<ErrorEventArgs> ExceptionOccurredEvent;
        public bool IsOpen => _port != null && _port.IsOpen;
        public Stream BaseStream => _port.BaseStream;

        public SerialPortCommunication(ISerialPortProvider portProvider, CommunicationSettings communicationSettings)
        {
            if (communicationSettings == null)
            {
                throw new ArgumentNullException(nameof(communicationSettings));
            }

            _portProvider = portProvider;
            _communicationSettings = communicationSettings;
            // The watchdog uses the same SerialReadTimeout that bounds the wait in Close.
            _dataReceivedTimeoutTimer = new ManualResetTimer(communicationSettings.SerialReadTimeout, OnDataReceivedTimeoutTimerElapsed);
        }

        private void OnDataReceivedTimeoutTimerElapsed(ElapsedEventArgs e)
        {
            ExceptionOccurredEvent?.Invoke(this, new ErrorEventArgs(new TimeoutException()));
        }

        private void OnSerialDataReceived(object sender, SerialDataReceivedEventArgs e)
        {
            // The timer is only restarted in active mode, which is the only mode where Open
            // started it.
            if (_isActiveConnection)
            {
                _dataReceivedTimeoutTimer.Reset();
            }

            try
            {
                string data = "";
                // Reads repeat until the text ends with CRLF or the port closes. For example,
                // chunks "41 0C" and "1A\r\n" produce one event with "41 0C 1A\r\n". If the port
                // closes first, the partial text is raised.
                while (!data.EndsWith(LineTerminator, StringComparison.InvariantCulture) && _port.IsOpen)
                {
                    data += _port.ReadExisting();
                }
                
                DataReceived?.Invoke(this, new DataEventArgs(data));
            }
            catch (Exception ex)
            {
                Log.TraceEvent(TraceEventType.Error, 0, "Error occured while reading serial data: {0}", ex);

                // With no subscribers, the exception is rethrown on the port's event thread.
                if (ExceptionOccurredEvent != null)
                {
                    ExceptionOccurredEvent(this, new ErrorEventArgs(ex));
                }
                else
                {
                    throw;
                }
            }
        }

        public void Open()
        {
            // Serial port must not be open.
            if (_port == null || !_port.IsOpen)
            {
                // A port that is still open is kept as is; otherwise a new port is taken from the
                // provider on each Open.
                _port = _portProvider.GetSerialPort();
                _port.DataReceived += OnSerialDataReceived;

                _port.Open();
                // HasFlag lets ActiveConnection be combined with other mode flags.
                _isActiveConnection = _communicationSettings.CommunicationMode.HasFlag(CommunicationMode.ActiveConnection);

                if (_isActiveConnection)
                {
                    _dataReceivedTimeoutTimer.Start();
                }
            }
        }

        public void Send(string data)
        {
            ThrowExceptionIfPortIsNotOpen();

            _port.WriteLine(data);
        }

        public void Close()
        {
            if (_port != null)
            {
                // Unsubscribing first keeps OnSerialDataReceived from handling data that arrives
                // while the port is being closed.
                _port.DataReceived -= OnSerialDataReceived;
                _dataReceivedTimeoutTimer.Stop();

                // Any data left in the serial port must be
                // flushed or read before closing the port
                if (_port.IsOpen)
                {
                    _port.ReadExisting();
                }

                // Task used to close port asynchronously
                Task.Run(() =>
                {
                    // Because of the Wait below, Close returns after at most SerialReadTimeout
                    // even if closing the port takes longer.
                    _port?.Close();
                    _port?.Dispose();
                })
                .Wait(_communicationSettings.SerialReadTimeout);

                _port = null;
            }
        }

        public void FlushReadBuffer()
        {
            ThrowExceptionIfPortIsNotOpen();

            // Buffered input is discarded; the text is only written to the log.
            var data = _port.ReadExisting();
            Log.TraceEvent(TraceEventType.Information, 0, "Flushing buffer: " + data);
        }

        private void ThrowExceptionIfPortIsNotOpen()
        {
            if (_port == null || !_port.IsOpen)
            {
                throw new InvalidOperationException("Port was not opened.");
            }
        }

        public void Dispose()
        {
            Dispose(disposing: true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Close runs first so the timer is stopped and the port released before the timer
                // is disposed.
                Close();

                // The Stop Timer and Dispose code must not be in the 'Close' method
                // but it must be in the 'Dispose(disposing)' method
                _dataReceivedTimeoutTimer.Dispose();
            }
        }
    }
}
