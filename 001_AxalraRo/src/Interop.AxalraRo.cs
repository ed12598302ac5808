#pragma warning disable 1591

namespace AxalraRo {
    
    
    /// <summary>
    /// This class contains the wrapper code for activating and hosting
    /// ActiveX controls in Windows Forms. It was created
    /// by the ActiveX control importer tool.  To use this
    /// type, add it to a project that also have a reference to the
    /// Interop.alraRo.dll assembly.
    /// This wrapper class is necessary when using an ActiveX control in Windows Forms.
    /// </summary>
    [System.ComponentModel.DesignTimeVisibleAttribute(true)]
    [System.Windows.Forms.AxHost.ClsidAttribute("{a7c67163-84a6-11d3-b43d-aff4af9cc5c1}")]
    public class AxvbwProgressBar : System.Windows.Forms.AxHost {
        
        /// <summary>
        /// Typed interface to the running native control. It is null until AttachInterfaces assigns
        /// it, and it stays null if the cast there throws, because that exception is caught. Each
        /// property reads this field and throws InvalidActiveXStateException while it is null.
        /// </summary>
        private alraRo._vbwProgressBar ocx;
        
        /// <summary>
        /// Sink object created in CreateSink and handed to the connection point. It is constructed
        /// with this wrapper instance.
        /// </summary>
        private AxvbwProgressBarEventMulticaster eventMulticaster;
        
        /// <summary>
        /// Handle for the event connection made in CreateSink, which DetachSink uses to disconnect.
        /// If CreateSink fails before the cookie is built, this stays null and the Disconnect call
        /// in DetachSink throws into its empty catch.
        /// </summary>
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;
        
        /// <summary>
        /// Creates a new instance of the AxvbwProgressBar class.
        /// </summary>
        public AxvbwProgressBar() : 
                base("a7c67163-84a6-11d3-b43d-aff4af9cc5c1") {
        }
        
        /// <summary>
        /// Hidden serialization keeps the designer from writing this property into form code. The
        /// DispId matches the dispatch id of the same member on the native control, and each
        /// property below carries its own id, one lower than the one before.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1745027083)]
        public virtual float Value {
            get {
                // The null check comes first so that an access before AttachInterfaces has set ocx
                // fails with an exception naming the property and whether it was a get or a set,
                // rather than a NullReferenceException.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Value", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // The float comes straight from the native control, with no conversion or range
                // check in the wrapper.
                return this.ocx.Value;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Value", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The wrapper applies no check against TotalValue or any range before passing the
                // value on.
                this.ocx.Value = value;
            }
        }
        
        /// <summary>
        /// This follows the same pattern as Value: a null guard, then a direct read or write of the
        /// matching native member with no conversion.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1745027082)]
        public virtual bool CalculatePercentage {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CalculatePercentage", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CalculatePercentage;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CalculatePercentage", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CalculatePercentage = value;
            }
        }
        
        /// <summary>
        /// This is a float like Value, but the wrapper keeps no relation between the two and
        /// forwards each one separately.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1745027081)]
        public virtual float TotalValue {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TotalValue", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TotalValue;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TotalValue", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.TotalValue = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1745027080)]
        public virtual bool ShowStatus {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowStatus", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ShowStatus;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowStatus", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ShowStatus = value;
            }
        }
        
        /// <summary>
        /// The property is named CtlText rather than Text because AxHost inherits Text from
        /// Control. Both accessors map to the native control's Text member, and the exception
        /// reports the name CtlText.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1745027079)]
        public virtual string CtlText {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CtlText", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Text;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CtlText", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Text = value;
            }
        }
        
        /// <summary>
        /// The property is named CtlFont so that it does not hide the inherited Control.Font. The
        /// native control holds an OLE font, which is aliased here as stdole.StdFont.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1745027078)]
        [System.Runtime.InteropServices.ComAliasNameAttribute("stdole.StdFont")]
        public virtual System.Drawing.Font CtlFont {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CtlFont", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // GetFontFromIFont converts the control's OLE font object into a managed
                // System.Drawing.Font.
                return ((System.Drawing.Font)(System.Windows.Forms.AxHost.GetFontFromIFont(this.ocx.Font)));
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CtlFont", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The reverse conversion wraps the managed font as an OLE font and casts it to
                // StdFont, which is the type the native Font member takes.
                this.ocx.Font = ((stdole.StdFont)(System.Windows.Forms.AxHost.GetIFontFromFont(value)));
            }
        }
        
        /// <summary>
        /// The native member is an OLE color stored as an unsigned 32-bit value, as the alias
        /// shows, and it is exposed here as System.Drawing.Color.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1745027077)]
        [System.Runtime.InteropServices.ComAliasNameAttribute("System.UInt32")]
        public virtual System.Drawing.Color ProgressColor {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ProgressColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // GetColorFromOleColor turns the OLE color value into a Color. That value may be a
                // system color index rather than plain RGB.
                return System.Windows.Forms.AxHost.GetColorFromOleColor(this.ocx.ProgressColor);
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ProgressColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // GetOleColorFromColor produces the unsigned OLE value the native member expects.
                // A managed Color cannot be passed to it directly.
                this.ocx.ProgressColor = System.Windows.Forms.AxHost.GetOleColorFromColor(value);
            }
        }
        
        /// <summary>
        /// This boolean is forwarded unchanged. The wrapper does not coordinate it with BorderLine,
        /// so both flags can be set at once.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1745027076)]
        public virtual bool Border3D {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Border3D", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Border3D;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Border3D", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Border3D = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1745027075)]
        public virtual bool BorderLine {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("BorderLine", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.BorderLine;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("BorderLine", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.BorderLine = value;
            }
        }
        
        /// <summary>
        /// This is another unchanged boolean pass-through, with the same null guard before each
        /// access.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1745027074)]
        public virtual bool Backwards {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Backwards", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Backwards;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Backwards", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Backwards = value;
            }
        }
        
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1745027073)]
        public virtual bool Horizontal {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Horizontal", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Horizontal;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Horizontal", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Horizontal = value;
            }
        }
        
        /// <summary>
        /// This string is separate from CtlText. It is passed through unchanged, and a null value
        /// is handed on as is.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1745027072)]
        public virtual string TextAfterProgress {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TextAfterProgress", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TextAfterProgress;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TextAfterProgress", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.TextAfterProgress = value;
            }
        }
        
        /// <summary>
        /// Creates the a event sink for this ActiveX control to handle events.
        /// This method is called when the native ActiveX control is created.
        /// </summary>
        protected override void CreateSink() {
            // The whole setup sits in a try block with an empty catch. If the sink cannot be
            // connected, the control still loads but no event connection exists.
            try {
                // The multicaster must exist before the cookie, because the cookie constructor
                // takes it as the sink.
                this.eventMulticaster = new AxvbwProgressBarEventMulticaster(this);
                // The connection uses ocx, so this step relies on AttachInterfaces having already
                // stored the interface. The typeof argument names the event interface whose
                // connection point the sink joins, and the returned cookie is kept for DetachSink.
                this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(alraRo.__vbwProgressBar));
            }
            catch (System.Exception ) {
            }
        }
        
        /// <summary>
        /// Detaches the event sink for this ActiveX control from the native ActiveX control.
        /// </summary>
        protected override void DetachSink() {
            try {
                // Disconnect ends the event connection so the native control stops calling into
                // the sink. Any exception is swallowed, including the one raised when the cookie
                // was never created.
                this.cookie.Disconnect();
            }
            catch (System.Exception ) {
            }
        }

        /// <summary>
        /// Attaches all interfaces
        /// </summary>
        protected override void AttachInterfaces() {
            // AxHost calls this once the native control exists. Because of the try block, a failed
            // cast leaves ocx null instead of throwing here.
            try {
                // GetOcx returns the native control object. The cast to _vbwProgressBar gives the
                // typed interface that every property and CreateSink use.
                this.ocx = ((alraRo._vbwProgressBar)(this.GetOcx()));
            }
            catch (System.Exception ) {
            }
        }
    }
}
#pragma warning restore 1591
