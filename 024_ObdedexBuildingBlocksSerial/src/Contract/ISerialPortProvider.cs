/*
 * Returns the serial port to use, as decided by the settings.
 */
namespace Obdedex.BuildingBlocks.Serial.Contract;

public interface ISerialPortProvider
{
    ISerialPort GetSerialPort();
}
