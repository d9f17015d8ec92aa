using System;

namespace Obdedex.BuildingBlocks.Serial.Contract
{
    /// <summary>
    /// The information of the serial port.
    /// </summary>
    public readonly struct SerialPortInfo : IEquatable<SerialPortInfo>
    {
        public string PortName { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="SerialPortInfo"/> class.
        /// </summary>
        /// <param name="portName">The port name of the serial port.</param>
        public SerialPortInfo(string portName)
        {
            // Null is rejected here, yet default(SerialPortInfo) still has a null PortName; string
            // == and HashCode.Combine both accept null, so equality and hashing work for it.
            PortName = portName ?? throw new ArgumentNullException(nameof(portName));
        }

        /// <inheritdoc />
        public override bool Equals(object obj)
        {
            if (obj is SerialPortInfo other)
            {
                return Equals(other);
            }

            return false;
        }

        /// <inheritdoc />
        public bool Equals(SerialPortInfo other)
        {
            // Ordinal and case-sensitive, so "COM1" and "com1" are different ports. The hash uses
            // the same single field, which keeps it consistent with equality.
            return PortName == other.PortName;
        }

        /// <inheritdoc />
        public override int GetHashCode()
        {
            return HashCode.Combine(PortName);
        }

        /// <inheritdoc />
        public static bool operator ==(SerialPortInfo left, SerialPortInfo right)
        {
            return left.Equals(right);
        }

        /// <inheritdoc />
        public static bool operator !=(SerialPortInfo left, SerialPortInfo right)
        {
            return !(left == right);
        }
    }
}
