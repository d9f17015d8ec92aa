/*
 * Creates a serial port object for a given port name.
 */
namespace Obdedex.BuildingBlocks.Serial.Contract;

public interface ISerialPortFactory
{
    ISerialPort Create(string portName);
}
