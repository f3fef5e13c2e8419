/*
 * Adapts the grid control's COM event interface to .NET events raised by an AxDataGrid. The
 * control calls methods on AxDataGridEventMulticaster. Each method packs that call's arguments
 * into a small holder object, or a plain EventArgs when there are none, and passes it to the
 * matching RaiseOn method of the AxDataGrid given to the constructor. Holder fields are public and
 * writable, so handlers answer the control by changing them. For every ref parameter, the
 * multicaster copies the field back after the RaiseOn call returns. The delegates at the end give
 * each holder type its handler signature.
 */
namespace AxMSDataGridLib
{
    using System;
    using System.Runtime.InteropServices;
    using Microsoft.Win32;
    
    
    /// <summary>
    /// Holder for a selection change. A handler answers by writing cancel, and SelChange copies
    /// that value back into its ref parameter once the handlers have run.
    /// </summary>
    public class DDataGridEvents_SelChangeEvent {
        
        public short cancel;
        
        /// <summary>
        /// Stores the value the control sent, so a handler that leaves cancel alone passes the same
        /// value straight back rather than a default of zero.
        /// </summary>
        public DDataGridEvents_SelChangeEvent(short cancel) {
            this.cancel = cancel;
        }
    }
    
    /// <summary>
    /// Carries only a column index. AfterColEdit takes colIndex by value and reads nothing back, so
    /// a handler that changes this field has no effect on the control.
    /// </summary>
    public class DDataGridEvents_AfterColEditEvent {
        
        public short colIndex;
        
        public DDataGridEvents_AfterColEditEvent(short colIndex) {
            this.colIndex = colIndex;
        }
    }
    
    /// <summary>
    /// Also one-way: AfterColUpdate creates this holder inline and never reads it again after
    /// raising the event.
    /// </summary>
    public class DDataGridEvents_AfterColUpdateEvent {
        
        public short colIndex;
        
        public DDataGridEvents_AfterColUpdateEvent(short colIndex) {
            this.colIndex = colIndex;
        }
    }
    
    /// <summary>
    /// Of its three fields, only cancel is copied back, by BeforeColEdit. colIndex and keyAscii
    /// arrive by value, so changes made to them are dropped.
    /// </summary>
    public class DDataGridEvents_BeforeColEditEvent {
        
        public short colIndex;
        
        public short keyAscii;
        
        public short cancel;
        
        public DDataGridEvents_BeforeColEditEvent(short colIndex, short keyAscii, short cancel) {
            this.colIndex = colIndex;
            this.keyAscii = keyAscii;
            this.cancel = cancel;
        }
    }
    
    /// <summary>
    /// Both oldValue and cancel are returned to the control. BeforeColUpdate copies each one back
    /// into its ref parameter, so a handler can replace oldValue as well as set cancel. Changes to
    /// colIndex are dropped.
    /// </summary>
    public class DDataGridEvents_BeforeColUpdateEvent {
        
        public short colIndex;
        
        /// <summary>
        /// Typed as object because the sink parameter is ref object. The holder keeps whatever
        /// reference the control supplied, including null, until a handler replaces it.
        /// </summary>
        public object oldValue;
        
        public short cancel;
        
        public DDataGridEvents_BeforeColUpdateEvent(short colIndex, object oldValue, short cancel) {
            this.colIndex = colIndex;
            this.oldValue = oldValue;
            this.cancel = cancel;
        }
    }
    
    /// <summary>
    /// BeforeDelete, BeforeInsert and BeforeUpdate each use one of these single-field holders the
    /// same way: cancel goes in from the control and whatever the handlers leave in it comes back
    /// out.
    /// </summary>
    public class DDataGridEvents_BeforeDeleteEvent {
        
        public short cancel;
        
        public DDataGridEvents_BeforeDeleteEvent(short cancel) {
            this.cancel = cancel;
        }
    }
    
    public class DDataGridEvents_BeforeInsertEvent {
        
        public short cancel;
        
        public DDataGridEvents_BeforeInsertEvent(short cancel) {
            this.cancel = cancel;
        }
    }
    
    public class DDataGridEvents_BeforeUpdateEvent {
        
        public short cancel;
        
        public DDataGridEvents_BeforeUpdateEvent(short cancel) {
            this.cancel = cancel;
        }
    }
    
    /// <summary>
    /// One-way: ButtonClick has no ref parameter, so nothing written to colIndex reaches the
    /// control.
    /// </summary>
    public class DDataGridEvents_ButtonClickEvent {
        
        public short colIndex;
        
        public DDataGridEvents_ButtonClickEvent(short colIndex) {
            this.colIndex = colIndex;
        }
    }
    
    public class DDataGridEvents_ColEditEvent {
        
        public short colIndex;
        
        public DDataGridEvents_ColEditEvent(short colIndex) {
            this.colIndex = colIndex;
        }
    }
    
    /// <summary>
    /// ColResize copies back cancel only. colIndex is an input whose changes are discarded.
    /// </summary>
    public class DDataGridEvents_ColResizeEvent {
        
        public short colIndex;
        
        public short cancel;
        
        public DDataGridEvents_ColResizeEvent(short colIndex, short cancel) {
            this.colIndex = colIndex;
            this.cancel = cancel;
        }
    }
    
    /// <summary>
    /// Only response is copied back, by Error. dataError arrives by value, so in effect it is an
    /// input only.
    /// </summary>
    public class DDataGridEvents_ErrorEvent {
        
        public short dataError;
        
        public short response;
        
        public DDataGridEvents_ErrorEvent(short dataError, short response) {
            this.dataError = dataError;
            this.response = response;
        }
    }
    
    /// <summary>
    /// One-way holder. HeadClick builds it inline and discards it after raising.
    /// </summary>
    public class DDataGridEvents_HeadClickEvent {
        
        public short colIndex;
        
        public DDataGridEvents_HeadClickEvent(short colIndex) {
            this.colIndex = colIndex;
        }
    }
    
    /// <summary>
    /// KeyDown copies keyCode back but not shift, because only keyCode is a ref parameter. If a
    /// handler sets keyCode from 65 to 0, the control's variable becomes 0. A change to shift is
    /// lost.
    /// </summary>
    public class DDataGridEvents_KeyDownEvent {
        
        public short keyCode;
        
        public short shift;
        
        public DDataGridEvents_KeyDownEvent(short keyCode, short shift) {
            this.keyCode = keyCode;
            this.shift = shift;
        }
    }
    
    /// <summary>
    /// keyAscii travels both ways: KeyPress writes the handler's final value into its ref
    /// parameter.
    /// </summary>
    public class DDataGridEvents_KeyPressEvent {
        
        public short keyAscii;
        
        public DDataGridEvents_KeyPressEvent(short keyAscii) {
            this.keyAscii = keyAscii;
        }
    }
    
    /// <summary>
    /// Same rule as the key-down holder: KeyUp returns keyCode and ignores any change to shift.
    /// </summary>
    public class DDataGridEvents_KeyUpEvent {
        
        public short keyCode;
        
        public short shift;
        
        public DDataGridEvents_KeyUpEvent(short keyCode, short shift) {
            this.keyCode = keyCode;
            this.shift = shift;
        }
    }
    
    /// <summary>
    /// All four fields are inputs, and MouseMove copies nothing back. x and y are int while button
    /// and shift are short, as in the sink method's parameters.
    /// </summary>
    public class DDataGridEvents_MouseMoveEvent {
        
        public short button;
        
        public short shift;
        
        public int x;
        
        public int y;
        
        public DDataGridEvents_MouseMoveEvent(short button, short shift, int x, int y) {
            this.button = button;
            this.shift = shift;
            this.x = x;
            this.y = y;
        }
    }
    
    /// <summary>
    /// Same layout as the mouse-move holder and likewise one-way. MouseDown discards it after
    /// raising.
    /// </summary>
    public class DDataGridEvents_MouseDownEvent {
        
        public short button;
        
        public short shift;
        
        public int x;
        
        public int y;
        
        public DDataGridEvents_MouseDownEvent(short button, short shift, int x, int y) {
            this.button = button;
            this.shift = shift;
            this.x = x;
            this.y = y;
        }
    }
    
    /// <summary>
    /// One-way like the other mouse holders. MouseUp reads nothing back from it.
    /// </summary>
    public class DDataGridEvents_MouseUpEvent {
        
        public short button;
        
        public short shift;
        
        public int x;
        
        public int y;
        
        public DDataGridEvents_MouseUpEvent(short button, short shift, int x, int y) {
            this.button = button;
            this.shift = shift;
            this.x = x;
            this.y = y;
        }
    }
    
    /// <summary>
    /// lastRow is an object because the sink parameter is ref object, and RowColChange writes it
    /// back after handlers run. lastCol is passed by value and is not returned.
    /// </summary>
    public class DDataGridEvents_RowColChangeEvent {
        
        public object lastRow;
        
        public short lastCol;
        
        public DDataGridEvents_RowColChangeEvent(object lastRow, short lastCol) {
            this.lastRow = lastRow;
            this.lastCol = lastCol;
        }
    }
    
    /// <summary>
    /// RowResize returns cancel only, after the handlers have had their chance to change it.
    /// </summary>
    public class DDataGridEvents_RowResizeEvent {
        
        public short cancel;
        
        public DDataGridEvents_RowResizeEvent(short cancel) {
            this.cancel = cancel;
        }
    }
    
    /// <summary>
    /// Scroll returns cancel only, copied back after RaiseOnScrollEvent returns.
    /// </summary>
    public class DDataGridEvents_ScrollEvent {
        
        public short cancel;
        
        public DDataGridEvents_ScrollEvent(short cancel) {
            this.cancel = cancel;
        }
    }
    
    /// <summary>
    /// With ClassInterfaceType.None, no class interface is generated, so COM clients reach this
    /// object only through the interfaces it implements, here DDataGridEvents. Every sink method is
    /// virtual, so a derived class can override the handling of any single event.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxDataGridEventMulticaster : MSDataGridLib.DDataGridEvents {
        
        /** Contains the parent AxDataGrid control.
        */
        private AxDataGrid parent;
        
        /** Initializes an instance of AxDataGridEventMulticaster.
        */
        public AxDataGridEventMulticaster(AxDataGrid parent) {
            // parent is stored as given. Every sink method calls through it and also passes it as
            // the sender, so it must refer to a live AxDataGrid before the control fires any
            // event.
            this.parent = parent;
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.SelChange
        */
        public virtual void SelChange(ref short cancel) {
            // Create event holder
            DDataGridEvents_SelChangeEvent e = new DDataGridEvents_SelChangeEvent(cancel);
            // The copy-back must come after this call. Reading e.cancel earlier would hand the
            // control its own value unchanged. Example: the control passes 0, a handler sets
            // e.cancel to 1, and the caller's cancel becomes 1.
            parent.RaiseOnSelChange(parent, e);
            cancel = e.cancel;
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.SplitChange
        */
        public virtual void SplitChange() {
            // Events without arguments get a fresh EventArgs and have no copy-back, so handlers
            // have no way to reply to the control.
            parent.RaiseOnSplitChange(parent, new System.EventArgs());
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.Click
        */
        public virtual void Click() {
            parent.RaiseOnClickEvent(parent, new System.EventArgs());
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.AfterColEdit
        */
        public virtual void AfterColEdit(short colIndex) {
            // One-way: the holder is created inline and dropped, since there is no ref parameter
            // to update.
            parent.RaiseOnAfterColEdit(parent, new DDataGridEvents_AfterColEditEvent(colIndex));
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.AfterColUpdate
        */
        public virtual void AfterColUpdate(short colIndex) {
            parent.RaiseOnAfterColUpdate(parent, new DDataGridEvents_AfterColUpdateEvent(colIndex));
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.AfterDelete
        */
        public virtual void AfterDelete() {
            parent.RaiseOnAfterDelete(parent, new System.EventArgs());
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.AfterInsert
        */
        public virtual void AfterInsert() {
            parent.RaiseOnAfterInsert(parent, new System.EventArgs());
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.AfterUpdate
        */
        public virtual void AfterUpdate() {
            parent.RaiseOnAfterUpdate(parent, new System.EventArgs());
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.BeforeColEdit
        */
        public virtual void BeforeColEdit(short colIndex, short keyAscii, ref short cancel) {
            // Create event holder
            DDataGridEvents_BeforeColEditEvent e = new DDataGridEvents_BeforeColEditEvent(colIndex, keyAscii, cancel);
            parent.RaiseOnBeforeColEdit(parent, e);
            // Only cancel goes back. keyAscii and colIndex were received by value, so nothing a
            // handler writes to them is returned.
            cancel = e.cancel;
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.BeforeColUpdate
        */
        public virtual void BeforeColUpdate(short colIndex, ref object oldValue, ref short cancel) {
            // Create event holder
            DDataGridEvents_BeforeColUpdateEvent e = new DDataGridEvents_BeforeColUpdateEvent(colIndex, oldValue, cancel);
            parent.RaiseOnBeforeColUpdate(parent, e);
            // oldValue is written back as well as cancel. If a handler replaces e.oldValue with
            // another object, the control's ref variable refers to that object afterwards.
            oldValue = e.oldValue;
            cancel = e.cancel;
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.BeforeDelete
        */
        public virtual void BeforeDelete(ref short cancel) {
            // Create event holder
            DDataGridEvents_BeforeDeleteEvent e = new DDataGridEvents_BeforeDeleteEvent(cancel);
            parent.RaiseOnBeforeDelete(parent, e);
            // Copies the handlers' final cancel into the control's variable. With no handler
            // changing it, the value passed in returns unchanged.
            cancel = e.cancel;
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.BeforeInsert
        */
        public virtual void BeforeInsert(ref short cancel) {
            // Create event holder
            DDataGridEvents_BeforeInsertEvent e = new DDataGridEvents_BeforeInsertEvent(cancel);
            parent.RaiseOnBeforeInsert(parent, e);
            // Same in-out pattern for cancel as BeforeDelete.
            cancel = e.cancel;
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.BeforeUpdate
        */
        public virtual void BeforeUpdate(ref short cancel) {
            // Create event holder
            DDataGridEvents_BeforeUpdateEvent e = new DDataGridEvents_BeforeUpdateEvent(cancel);
            parent.RaiseOnBeforeUpdate(parent, e);
            // Same in-out pattern for cancel as BeforeDelete.
            cancel = e.cancel;
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.ButtonClick
        */
        public virtual void ButtonClick(short colIndex) {
            // One-way notification with no copy-back.
            parent.RaiseOnButtonClick(parent, new DDataGridEvents_ButtonClickEvent(colIndex));
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.Change
        */
        public virtual void Change() {
            parent.RaiseOnChange(parent, new System.EventArgs());
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.ColEdit
        */
        public virtual void ColEdit(short colIndex) {
            parent.RaiseOnColEdit(parent, new DDataGridEvents_ColEditEvent(colIndex));
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.ColResize
        */
        public virtual void ColResize(short colIndex, ref short cancel) {
            // Create event holder
            DDataGridEvents_ColResizeEvent e = new DDataGridEvents_ColResizeEvent(colIndex, cancel);
            parent.RaiseOnColResize(parent, e);
            // colIndex is not copied back. Only the handler's cancel value reaches the control.
            cancel = e.cancel;
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.DblClick
        */
        public virtual void DblClick() {
            parent.RaiseOnDblClick(parent, new System.EventArgs());
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.Error
        */
        public virtual void Error(short dataError, ref short response) {
            // Create event holder
            DDataGridEvents_ErrorEvent e = new DDataGridEvents_ErrorEvent(dataError, response);
            parent.RaiseOnError(parent, e);
            // response is the single value returned. A handler that leaves it untouched returns
            // exactly what the control passed in.
            response = e.response;
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.HeadClick
        */
        public virtual void HeadClick(short colIndex) {
            parent.RaiseOnHeadClick(parent, new DDataGridEvents_HeadClickEvent(colIndex));
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.KeyDown
        */
        public virtual void KeyDown(ref short keyCode, short shift) {
            // Create event holder
            DDataGridEvents_KeyDownEvent e = new DDataGridEvents_KeyDownEvent(keyCode, shift);
            parent.RaiseOnKeyDownEvent(parent, e);
            // Only keyCode is returned, because shift is a value parameter whose changes in
            // e.shift are lost.
            keyCode = e.keyCode;
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.KeyPress
        */
        public virtual void KeyPress(ref short keyAscii) {
            // Create event holder
            DDataGridEvents_KeyPressEvent e = new DDataGridEvents_KeyPressEvent(keyAscii);
            parent.RaiseOnKeyPressEvent(parent, e);
            // The handler's final keyAscii replaces the control's value, so a handler can rewrite
            // the key the control sees.
            keyAscii = e.keyAscii;
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.KeyUp
        */
        public virtual void KeyUp(ref short keyCode, short shift) {
            // Create event holder
            DDataGridEvents_KeyUpEvent e = new DDataGridEvents_KeyUpEvent(keyCode, shift);
            parent.RaiseOnKeyUpEvent(parent, e);
            // Mirrors KeyDown: keyCode goes back and shift does not.
            keyCode = e.keyCode;
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.MouseMove
        */
        public virtual void MouseMove(short button, short shift, int x, int y) {
            // Mouse events are one-way. The holder is built inline with no copy-back.
            parent.RaiseOnMouseMoveEvent(parent, new DDataGridEvents_MouseMoveEvent(button, shift, x, y));
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.MouseDown
        */
        public virtual void MouseDown(short button, short shift, int x, int y) {
            parent.RaiseOnMouseDownEvent(parent, new DDataGridEvents_MouseDownEvent(button, shift, x, y));
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.MouseUp
        */
        public virtual void MouseUp(short button, short shift, int x, int y) {
            parent.RaiseOnMouseUpEvent(parent, new DDataGridEvents_MouseUpEvent(button, shift, x, y));
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.OnAddNew
        */
        public virtual void OnAddNew() {
            parent.RaiseOnOnAddNew(parent, new System.EventArgs());
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.RowColChange
        */
        public virtual void RowColChange(ref object lastRow, short lastCol) {
            // Create event holder
            DDataGridEvents_RowColChangeEvent e = new DDataGridEvents_RowColChangeEvent(lastRow, lastCol);
            parent.RaiseOnRowColChange(parent, e);
            // lastRow is written back because it is a ref parameter. lastCol was passed by value
            // and is not returned.
            lastRow = e.lastRow;
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.RowResize
        */
        public virtual void RowResize(ref short cancel) {
            // Create event holder
            DDataGridEvents_RowResizeEvent e = new DDataGridEvents_RowResizeEvent(cancel);
            parent.RaiseOnRowResize(parent, e);
            // Copies cancel back after handlers run, like the other single-cancel events.
            cancel = e.cancel;
        }
        
        /** Implements MSDataGridLib.DDataGridEvents.Scroll
        */
        public virtual void Scroll(ref short cancel) {
            // Create event holder
            DDataGridEvents_ScrollEvent e = new DDataGridEvents_ScrollEvent(cancel);
            parent.RaiseOnScrollEvent(parent, e);
            // Copies cancel back after RaiseOnScrollEvent returns. Any earlier copy would return
            // the control's value unchanged.
            cancel = e.cancel;
        }
    }
    
    /// <summary>
    /// Each holder class has exactly one matching handler delegate here, taking the sender and the
    /// holder. Handlers reply by mutating the holder, not through a return value, which is why
    /// every delegate returns void.
    /// </summary>
    public delegate void DDataGridEvents_AfterColEditEventHandler(object sender, DDataGridEvents_AfterColEditEvent e);
    
    public delegate void DDataGridEvents_AfterColUpdateEventHandler(object sender, DDataGridEvents_AfterColUpdateEvent e);
    
    public delegate void DDataGridEvents_BeforeColEditEventHandler(object sender, DDataGridEvents_BeforeColEditEvent e);
    
    public delegate void DDataGridEvents_BeforeColUpdateEventHandler(object sender, DDataGridEvents_BeforeColUpdateEvent e);
    
    public delegate void DDataGridEvents_BeforeDeleteEventHandler(object sender, DDataGridEvents_BeforeDeleteEvent e);
    
    public delegate void DDataGridEvents_BeforeInsertEventHandler(object sender, DDataGridEvents_BeforeInsertEvent e);
    
    public delegate void DDataGridEvents_BeforeUpdateEventHandler(object sender, DDataGridEvents_BeforeUpdateEvent e);
    
    public delegate void DDataGridEvents_ButtonClickEventHandler(object sender, DDataGridEvents_ButtonClickEvent e);
    
    public delegate void DDataGridEvents_ColEditEventHandler(object sender, DDataGridEvents_ColEditEvent e);
    
    public delegate void DDataGridEvents_ColResizeEventHandler(object sender, DDataGridEvents_ColResizeEvent e);
    
    public delegate void DDataGridEvents_ErrorEventHandler(object sender, DDataGridEvents_ErrorEvent e);
    
    public delegate void DDataGridEvents_HeadClickEventHandler(object sender, DDataGridEvents_HeadClickEvent e);
    
    public delegate void DDataGridEvents_KeyDownEventHandler(object sender, DDataGridEvents_KeyDownEvent e);
    
    public delegate void DDataGridEvents_KeyPressEventHandler(object sender, DDataGridEvents_KeyPressEvent e);
    
    public delegate void DDataGridEvents_KeyUpEventHandler(object sender, DDataGridEvents_KeyUpEvent e);
    
    public delegate void DDataGridEvents_MouseDownEventHandler(object sender, DDataGridEvents_MouseDownEvent e);
    
    public delegate void DDataGridEvents_MouseMoveEventHandler(object sender, DDataGridEvents_MouseMoveEvent e);
    
    public delegate void DDataGridEvents_MouseUpEventHandler(object sender, DDataGridEvents_MouseUpEvent e);
    
    /// <summary>
    /// Handlers of this type may replace e.lastRow with any object, and RowColChange passes that
    /// reference back to the control.
    /// </summary>
    public delegate void DDataGridEvents_RowColChangeEventHandler(object sender, DDataGridEvents_RowColChangeEvent e);
    
    public delegate void DDataGridEvents_RowResizeEventHandler(object sender, DDataGridEvents_RowResizeEvent e);
    
    public delegate void DDataGridEvents_ScrollEventHandler(object sender, DDataGridEvents_ScrollEvent e);
    
    /// <summary>
    /// Used by SelChange, the first sink method, even though it is declared last. A handler sets
    /// e.cancel to answer the control.
    /// </summary>
    public delegate void DDataGridEvents_SelChangeEventHandler(object sender, DDataGridEvents_SelChangeEvent e);
}
