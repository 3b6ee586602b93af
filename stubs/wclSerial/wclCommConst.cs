// Stand-in for the wcl Serial library (wclSerial): wclSerial.wclCommConst. Written from the callers
// in NORMENIA (SerialTransfer.vb).
// SerialTransfer.vb names wclSerial.wclCommConst.CR and, with both wclSerial and wclCommunication
// imported, the unqualified wclCommConst.CR/STX. A second type wclSerial.wclCommConst would make the
// unqualified name ambiguous in VB, so this one is nested in a VB standard module: VB finds it by
// the qualified name, while the unqualified name still resolves to wclCommunication.wclCommConst.

using Microsoft.VisualBasic.CompilerServices;

namespace wclSerial
{
    [StandardModule]
    public sealed class wclSerialConst
    {
        private wclSerialConst() { }

        public static class wclCommConst
        {
            public const string CR = wclCommunication.wclCommConst.CR;
        }
    }
}
