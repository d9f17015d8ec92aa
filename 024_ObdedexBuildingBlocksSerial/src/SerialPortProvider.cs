/*
 * Chooses the port from the settings. When PortName is exactly "auto", it runs the scanner
 * synchronously and builds a port for the first device that answered; otherwise it builds a port
 * for the configured name. The port comes straight from the factory, so the caller must open and
 * dispose it.
 */
using Obdedex.BuildingBlocks.Serial.Contract;

namespace Obdedex.BuildingBlocks.Serial;

public class SerialPortProvider : ISerialPortProvider
{
    public SerialPortProvider(
        CommunicationSettings communicationSettings,
        ISerialPortScanner portScanner,
        ISerialPortFactory serialPortFactory)
    {
        _communicationSettings = communicationSettings;
        _portScanner = portScanner;
        _serialPortFactory = serialPortFactory;
    }

    public ISerialPort GetSerialPort()
    {
        if (_communicationSettings.PortName == CommunicationSettings.AutoPortEnumerationId)
        {
            // Result blocks the calling thread until the whole scan ends, and a scan failure such
            // as no device found arrives wrapped in an AggregateException.
            var serialPortInfo = _portScanner.FindFirstAsync().Result;

            return _serialPortFactory.Create(serialPortInfo.PortName);
        }
        return _serialPortFactory.Create(_communicationSettings.PortName);
    }

    private readonly CommunicationSettings _communicationSettings;
    private readonly ISerialPortScanner _portScanner;
    private readonly ISerialPortFactory _serialPortFactory;
}
