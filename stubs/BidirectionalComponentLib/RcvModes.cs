// Stand-in for the receiver component type library (BidirectionalComponentLib): only the receive-mode
// value the product sets. rcvResponse is plain keypad response data, the key-data bit (1) of
// PriteRo's GarmeNexs.ReceiverModes.
namespace BidirectionalComponentLib
{
    public enum RcvModes { rcvResponse = 1 }
}
