/*
 * Declares six callback signatures: two take a string, one takes an Aircraft, and three take no
 * arguments.
 */
namespace briroNex;

internal delegate void DataMessageDelegate(string message);

internal delegate void AircraftMessageDelegate(Aircraft aircraft);

internal delegate void PingCommunicatorDisconnectDelegate();

internal delegate void VRSReceiverDisconnectDelegate();

internal delegate void SetTextDelegate(string text);

internal delegate void ClearLogDelegate();
