/*
 * Probes serial ports for a device that subclasses define. Each port named by the enumerator is
 * created, opened with ScanTimeout for reads and writes, sent TestCommand as a line, and its reply
 * line is passed to AnswerIsAsExpected. FindAllAsync keeps every port that matched, while
 * FindFirstAsync stops at the first; both run on the thread pool and throw
 * DirectoryNotFoundException when no port exists or none matches. A timeout or any other failure
 * on a port is logged and only skips that port. One Cancellation source lives as long as the
 * scanner, so once it is cancelled every later scan skips all ports.
 */
using System;
using System.Diagnostics;
using System.IO.Ports;
using System.Threading;
using System.Threading.Tasks;
using Obdedex.BuildingBlocks.Serial.Contract;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Obdedex.BuildingBlocks.Serial;
public abstract class SerialPortScanner : ISerialPortScanner
{
    protected static readonly TraceSource Log = Logger.Default;

    /// <summary>
    /// Default of 250 ms, used for both the read and the write timeout of each probed port.
    /// </summary>
    public TimeSpan ScanTimeout { get; set; } = TimeSpan.FromMilliseconds(ScanTimeoutInMilliseconds);

    public CancellationTokenSource Cancellation { get; } = new();

    protected abstract string TestCommand { get; }

    /// <summary>
    /// Decides from the reply line whether the port holds the wanted device; a throw here counts as
    /// a failed port and is logged.
    /// </summary>
    protected abstract bool AnswerIsAsExpected(string answer);

    protected SerialPortScanner(
        ISerialPortEnumerator serialPortEnumerator,
        ISerialPortFactory portCreator)
    {
        _serialPortEnumerator = serialPortEnumerator;
        _portCreator = portCreator;
    }

    public Task<IEnumerable<SerialPortInfo>> FindAllAsync()
    {
        return Task.Run(() => FindAll());
    }

    private IEnumerable<SerialPortInfo> FindAll()
    {
        var availablePortNames = _serialPortEnumerator.GetPortNames();
        // An empty port list fails before any probing, with a message that differs from the
        // no-match case.
        if (!availablePortNames.Any())
            throw new DirectoryNotFoundException("No serial device found. No serial ports are available.");

        // Probes the ports one after another, each waiting up to ScanTimeout for its reply, so the
        // total time grows with the number of ports.
        var connectedPorts = TestAllPorts(availablePortNames);
        if (!connectedPorts.Any())
            throw new DirectoryNotFoundException("No connected serial device found.");

        return connectedPorts;
    }

    public Task<SerialPortInfo> FindFirstAsync()
    {
        return Task.Run(() => FindFirst());
    }

    private SerialPortInfo FindFirst()
    {
        var availablePortNames = _serialPortEnumerator.GetPortNames();
        if (!availablePortNames.Any())
            throw new DirectoryNotFoundException("No serial device found. No serial ports are available.");

        var connectedPort = TestAllPortsUntilFirstHit(availablePortNames);
        // A null or empty port name in the result means no port matched.
        if (string.IsNullOrEmpty(connectedPort.PortName))
            throw new DirectoryNotFoundException("No connected serial device found.");

        return connectedPort;
    }

    private SerialPortInfo TestAllPortsUntilFirstHit(
        IEnumerable<string> availablePortNames)
    {
        // Stays default unless a port matches, which FindFirst reads as no hit.
        var firstPort = default(SerialPortInfo);
        foreach (var availablePort in availablePortNames)
        {
            // After cancellation the loop still walks the list but probes nothing, so the default
            // result comes back.
            if (Cancellation.Token.IsCancellationRequested == false)
            {
                try
                {
                    Log.TraceEvent(TraceEventType.Verbose, 0, $"Trying if {availablePort} is a requested device.");

                    var answerFromPort = GetAnswerFromPort(availablePort);
                    if (AnswerIsAsExpected(answerFromPort))
                    {
                        Log.TraceEvent(TraceEventType.Information, 0, $"Port {availablePort} is a requested device.");
                        firstPort = new SerialPortInfo(availablePort);
                        // Stops probing the remaining ports once one matches.
                        break;
                    }
                }
                catch (TimeoutException ex)
                {
                    // A read or write that exceeds ScanTimeout ends up here; ports that stay
                    // silent are expected, so this is only logged as verbose.
                    Log.TraceEvent(TraceEventType.Verbose, 0, $"{availablePort} is probably not a requested device. Did not answer to our call: {ex.Message}.");
                }
                catch (Exception ex)
                {
                    // Any other failure, such as a port already in use, is logged as a warning and
                    // the loop moves on to the next port.
                    Log.TraceEvent(TraceEventType.Warning, 0, $"{availablePort} is probably not a requested device: {ex.Message}.");
                }
            }
        }

        return firstPort;
    }

    private IEnumerable<SerialPortInfo> TestAllPorts(
        IEnumerable<string> availablePortNames)
    {
        // Collects every match in port order; the list stays empty if the scan was cancelled or no
        // port answered as expected.
        var connectedPorts = new List<SerialPortInfo>();
        foreach (var availablePort in availablePortNames)
        {
            if (Cancellation.Token.IsCancellationRequested == false)
            {
                try
                {
                    Log.TraceEvent(TraceEventType.Verbose, 0, $"Trying if {availablePort} is a requested device.");

                    var answerFromPort = GetAnswerFromPort(availablePort);
                    if (AnswerIsAsExpected(answerFromPort))
                    {
                        Log.TraceEvent(TraceEventType.Information, 0, $"Port {availablePort} is a requested device.");
                        connectedPorts.Add(new SerialPortInfo(availablePort));
                    }
                }
                catch (TimeoutException ex)
                {
                    Log.TraceEvent(TraceEventType.Verbose, 0, $"{availablePort} is probably not a requested device. Did not answer to our call: {ex.Message}.");
                }
                catch (Exception ex)
                {
                    Log.TraceEvent(TraceEventType.Warning, 0, $"{availablePort} is probably not a requested device: {ex.Message}.");
                }
            }
        }

        return connectedPorts;
    }

    private string GetAnswerFromPort(string portName)
    {
        // The using declaration disposes the port on return or on any exception, so it is closed
        // before the next port is probed or anyone later opens it.
        using var port = _portCreator.Create(portName);

        // The int cast drops fractions, for example 250.7 ms becomes 250.
        port.ReadTimeout = (int)ScanTimeout.TotalMilliseconds;
        port.WriteTimeout = (int)ScanTimeout.TotalMilliseconds;

        port.Open();

        // Discards bytes that are already buffered, so stale data is not read as the reply.
        port.ReadExisting();

        // WriteLine appends the port's NewLine, and ReadLine then blocks until a full line arrives
        // or ReadTimeout raises TimeoutException.
        port.WriteLine(TestCommand);
        return port.ReadLine();
    }

    private const double ScanTimeoutInMilliseconds = 250;
    private readonly ISerialPortEnumerator _serialPortEnumerator;
    private readonly ISerialPortFactory _portCreator;
}
