#pragma warning disable 1591

namespace AxFenvaRix {
    using System;
    using System.ComponentModel;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using System.Windows.Forms.Design;
    using System.Windows.Forms.Layout;
    
    
    /// <summary>
    ///A class representing a COM component.
    ///</summary>
    [DesignTimeVisible(true)]
    [global::System.Windows.Forms.AxHost.ClsidAttribute("{9c3131fb-8b72-11d5-bb8b-cc4de7d0de76}")]
    public class AxRenvaliaCRWrapper : global::System.Windows.Forms.AxHost {
        /// <summary>
        /// The COM interface of the hosted control, assigned only in AttachInterfaces; it is null
        /// until then and stays null if the cast there fails, which is the state every member's
        /// guard tests for.
        /// </summary>
        private FenvaRix._RenvaliaCRWrapper ocx;
        /// <summary>
        /// Receiver object registered with the control's connection point in CreateSink; holding it
        /// in a field keeps a reference to it for as long as this wrapper lives.
        /// </summary>
        private AxRenvaliaCRWrapperEventMulticaster eventMulticaster;
        /// <summary>
        /// Handle for the event connection made in CreateSink; DetachSink needs it to disconnect,
        /// and it remains null when no connection was made.
        /// </summary>
        private global::System.Windows.Forms.AxHost.ConnectionPointCookie cookie;
        
        /// <summary>
        /// Passes the same class id as the ClsidAttribute so AxHost knows which COM class to
        /// create; the COM object is not created by this constructor, so ocx is still null when it
        /// returns.
        /// </summary>
        public AxRenvaliaCRWrapper() : 
                base("9c3131fb-8b72-11d5-bb8b-cc4de7d0de76") {
        }
        
        /// <summary>
        /// Each property below follows one pattern: a DispId tying it to the control's dispatch
        /// member, a Hidden serialization setting so the Forms designer writes no code for the
        /// value, and a getter that guards on ocx before reading the COM property.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027146)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int Events {
            get {
                // Throwing here instead of dereferencing null gives callers an AxHost error that
                // names the member and the kind of access, for example Events with PropertyGet.
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("Events", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Events;
            }
        }
        
        /// <summary>
        /// EventIndex is the only property in this class with a setter; reads and writes both pass
        /// straight through to the control.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027145)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int EventIndex {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("EventIndex", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.EventIndex;
            }
            // The wrapper keeps no copy of the value, so what is written is held only by the COM
            // control, and any effect it has on later reads of other properties happens inside
            // that control.
            set {
                if ((this.ocx == null)) {
                    // The guard reports PropertySet rather than PropertyGet, so the exception
                    // states that a write, not a read, was attempted before attachment.
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("EventIndex", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.EventIndex = value;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027144)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int SerialNumber {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SerialNumber", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SerialNumber;
            }
        }
        
        /// <summary>
        /// The short-typed properties carry the control's 16-bit signed values unchanged, so they
        /// range from -32768 to 32767, and no widening, scaling or validation is done here.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027143)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short Id {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("Id", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Id;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027142)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short TreeId {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("TreeId", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TreeId;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027141)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short AsstId {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("AsstId", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AsstId;
            }
        }
        
        /// <summary>
        /// The COM member is named Bottom; exposing it under that name would hide the int Bottom
        /// that Control already provides for layout, so the wrapper uses a different name.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027140)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short CtlBottom {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("CtlBottom", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Reads ocx.Bottom, not a member called CtlBottom; renaming either side must keep
                // this mapping intact.
                return this.ocx.Bottom;
            }
        }
        
        /// <summary>
        /// BottomDiaOb through BrhDiaOb and BottomDiaIb through BrhDiaIb form two parallel sets of
        /// five read-only values, each read from the control member of the same name.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027139)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short BottomDiaOb {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("BottomDiaOb", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.BottomDiaOb;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027138)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short MidDiaOb {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("MidDiaOb", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MidDiaOb;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027137)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short TopDiaOb {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("TopDiaOb", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TopDiaOb;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027136)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short TestDiaOb {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("TestDiaOb", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TestDiaOb;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027135)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short BrhDiaOb {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("BrhDiaOb", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.BrhDiaOb;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027134)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short BottomDiaIb {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("BottomDiaIb", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.BottomDiaIb;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027133)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short MidDiaIb {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("MidDiaIb", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MidDiaIb;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027132)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short TopDiaIb {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("TopDiaIb", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TopDiaIb;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027131)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short TestDiaIb {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("TestDiaIb", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TestDiaIb;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027130)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short BrhDiaIb {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("BrhDiaIb", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.BrhDiaIb;
            }
        }
        
        /// <summary>
        /// RealLength, EstimatedLength and SellLength are three separate reads from the control;
        /// none is derived from another here.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027129)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short RealLength {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("RealLength", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.RealLength;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027128)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short EstimatedLength {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("EstimatedLength", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.EstimatedLength;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027127)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short SellLength {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SellLength", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SellLength;
            }
        }
        
        /// <summary>
        /// VolMidRed is one of five int-typed properties, with Events, EventIndex, SerialNumber and
        /// LogTime; the rest are short.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027126)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int VolMidRed {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("VolMidRed", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.VolMidRed;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027125)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short MidRedLen {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("MidRedLen", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MidRedLen;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027124)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short PriceType {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("PriceType", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PriceType;
            }
        }
        
        /// <summary>
        /// Price is not computed from PriceType here; each getter is its own call into the control.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027123)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short Price {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("Price", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Price;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027122)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short LosNr {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("LosNr", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.LosNr;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027121)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short Quality {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("Quality", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Quality;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027120)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short BrkCode {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("BrkCode", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.BrkCode;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027119)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short LenClass {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("LenClass", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.LenClass;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027118)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short DiaClass {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("DiaClass", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DiaClass;
            }
        }
        
        [global::System.Runtime.InteropServices.DispId(1745027117)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short Color {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("Color", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Color;
            }
        }
        
        /// <summary>
        /// LogTime is the last of the 31 properties and, like the others, makes one COM call per
        /// read, so code that reads many values in a loop pays one call into the control for each.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027116)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int LogTime {
            get {
                if ((this.ocx == null)) {
                    throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("LogTime", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.LogTime;
            }
        }
        
        /// <summary>
        /// This three-argument form calls the interface's SetParameters through reflection, filling
        /// in a fixed 0 as the fourth argument and copying the first three by-ref results back to
        /// the caller.
        /// </summary>
        public virtual void SetParameters(ref short paramIndex, ref short nPointer, ref object vParam) {
            if ((this.ocx == null)) {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetParameters", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The array carries arguments both ways: MethodInfo.Invoke writes the final values of
            // by-ref parameters back into it, and the assignments after Invoke copy them out.
            object[] paramsArray = new object[4];
            paramsArray[0] = paramIndex;
            paramsArray[1] = nPointer;
            paramsArray[2] = vParam;
            // The boxed value must be an Int16, not an int literal 0, because reflection will not
            // narrow a boxed Int32 to the short parameter and would throw ArgumentException.
            paramsArray[3] = ((System.Int16)(0));
            object[] varParamsArray = paramsArray;
            global::System.Type types = typeof(FenvaRix._RenvaliaCRWrapper);
            // GetMethod by name alone locates the interface's SetParameters; the four array slots
            // must match its parameter list in order and type.
            global::System.Reflection.MethodInfo temp = types.GetMethod("SetParameters");
            // Unlike the four-argument overload, an exception raised by the control reaches the
            // caller wrapped in a TargetInvocationException, as reflection does for any failing
            // target.
            temp.Invoke(this.ocx, varParamsArray);
            // Unboxing with an Int16 cast needs the slot to still hold a boxed short. For example,
            // paramIndex 3, nPointer 7 and vParam "x" build {3, 7, "x", 0}; if the control sets
            // its second argument to 8, nPointer comes back as 8, while any change to the fourth
            // slot is dropped.
            paramIndex = ((System.Int16)(varParamsArray[0]));
            nPointer = ((System.Int16)(varParamsArray[1]));
            vParam = varParamsArray[2];
        }
        
        /// <summary>
        /// This overload calls the interface directly, so all four by-ref values, including
        /// nPointer2, flow back to the caller without reflection.
        /// </summary>
        public virtual void SetParameters(ref short paramIndex, ref short nPointer, ref object vParam, ref short nPointer2) {
            if ((this.ocx == null)) {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetParameters", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetParameters(ref paramIndex, ref nPointer, ref vParam, ref nPointer2);
        }
        
        /// <summary>
        /// The file name is passed by ref, so the control may replace it and the caller's variable
        /// sees the change; the bool is returned exactly as the control gives it.
        /// </summary>
        public virtual bool WriteGermanAscii(ref string sFileName) {
            if ((this.ocx == null)) {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("WriteGermanAscii", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.WriteGermanAscii(ref sFileName);
            return retVal;
        }
        
        /// <summary>
        /// Same calling pattern as WriteGermanAscii, routed to the control's WriteFinnAscii.
        /// </summary>
        public virtual bool WriteFinnAscii(ref string sFileName) {
            if ((this.ocx == null)) {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("WriteFinnAscii", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.WriteFinnAscii(ref sFileName);
            return retVal;
        }
        
        /// <summary>
        /// OpenFile, like the write methods, reports its outcome only through the returned bool; a
        /// false result raises no exception here.
        /// </summary>
        public virtual bool OpenFile(ref string fileName) {
            if ((this.ocx == null)) {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("OpenFile", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.OpenFile(ref fileName);
            return retVal;
        }
        
        /// <summary>
        /// The mask is a 16-bit short passed by ref, and the returned count is whatever int the
        /// control computes for it.
        /// </summary>
        public virtual int EventsInAFile(ref short eventMask) {
            if ((this.ocx == null)) {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("EventsInAFile", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.EventsInAFile(ref eventMask);
            return retVal;
        }
        
        /// <summary>
        /// Returns an int, while GetCalDiams returns a short for the same kind of index argument,
        /// so callers should not assume the two results share a range.
        /// </summary>
        public virtual int GetLogVolumes(ref short index) {
            if ((this.ocx == null)) {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("GetLogVolumes", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetLogVolumes(ref index);
            return retVal;
        }
        
        public virtual short GetCalDiams(ref short index) {
            if ((this.ocx == null)) {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("GetCalDiams", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            short retVal = this.ocx.GetCalDiams(ref index);
            return retVal;
        }

        /// <summary>
        /// Sets up the event sink.
        ///</summary>
        protected override void CreateSink() {
            // Needs ocx already set by AttachInterfaces, because the cookie connects to that
            // object. Any exception here is swallowed, so if the connection cannot be made, cookie
            // stays unset and the control runs without raising events.
            try {
                this.eventMulticaster = new AxRenvaliaCRWrapperEventMulticaster(this);
            	// The third argument names the event interface the control sources;
            	// eventMulticaster has to implement that interface for ConnectionPointCookie to
            	// accept it as the sink.
            	this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(FenvaRix.__RenvaliaCRWrapper));
            }
            catch (System.Exception) {
            }
        }
        
        /// <summary>
        /// Detaches the event sink.
        ///</summary>
        protected override void DetachSink() {
            // When CreateSink never connected, cookie is null and the NullReferenceException from
            // Disconnect is caught here, so detaching still completes in that case.
            try {
                this.cookie.Disconnect();
            }
            catch (System.Exception) {
            }
        }
        
        /// <summary>
        /// Called when the control's outside interface is created.  We can
        /// safely cast and retrieve our interface pointer at this time.
        ///</summary>
        protected override void AttachInterfaces() {
            // The cast asks the COM object for the _RenvaliaCRWrapper interface; if that fails,
            // the exception is dropped and ocx stays null, so each property and method later
            // throws InvalidActiveXStateException instead.
            try {
                this.ocx = ((FenvaRix._RenvaliaCRWrapper)(this.GetOcx()));
            }
            catch (System.Exception) {
            }
        }
    }
}
