// Stand-in for the AxHost wrapper of the DataGrid ActiveX control, which can't be had here.
// It holds only what AxDataGridEventMulticaster (AxMSDataGridLib.cs) calls: the events and the RaiseOn... methods,
// each of which just invokes its event if set. No real control is named (empty CLSID) and none is ever activated.
namespace AxMSDataGridLib
{
    using System;

    /// <summary>
    /// Each event below can be subscribed to from anywhere, but its Raise method is internal, so
    /// only code in this assembly can fire it. Events that carry data use their own
    /// DDataGridEvents_...EventHandler delegate, and the rest use plain EventHandler.
    /// </summary>
    public class AxDataGrid : System.Windows.Forms.AxHost
    {
        public AxDataGrid() : base("00000000-0000-0000-0000-000000000000") { }

        public event DDataGridEvents_SelChangeEventHandler SelChange;
        /// <summary>
        /// The null-conditional call reads SelChange once, so removing a handler on another thread
        /// between the check and the call cannot cause a null reference. Handlers run synchronously
        /// on the caller's thread, in the order they were added, and an exception from one
        /// propagates out and skips the rest.
        /// </summary>
        internal void RaiseOnSelChange(object sender, DDataGridEvents_SelChangeEvent e) { SelChange?.Invoke(sender, e); }
        public event EventHandler SplitChange;
        internal void RaiseOnSplitChange(object sender, EventArgs e) { SplitChange?.Invoke(sender, e); }
        /// <summary>
        /// Control already declares Click, so this is a separate event: a handler added to Click
        /// never receives what RaiseOnClickEvent fires. KeyDownEvent, KeyPressEvent, KeyUpEvent,
        /// MouseMoveEvent, MouseDownEvent and MouseUpEvent stand apart in the same way from
        /// Control's events with the same base name.
        /// </summary>
        public event EventHandler ClickEvent;
        internal void RaiseOnClickEvent(object sender, EventArgs e) { ClickEvent?.Invoke(sender, e); }
        public event DDataGridEvents_AfterColEditEventHandler AfterColEdit;
        internal void RaiseOnAfterColEdit(object sender, DDataGridEvents_AfterColEditEvent e) { AfterColEdit?.Invoke(sender, e); }
        public event DDataGridEvents_AfterColUpdateEventHandler AfterColUpdate;
        internal void RaiseOnAfterColUpdate(object sender, DDataGridEvents_AfterColUpdateEvent e) { AfterColUpdate?.Invoke(sender, e); }
        public event EventHandler AfterDelete;
        internal void RaiseOnAfterDelete(object sender, EventArgs e) { AfterDelete?.Invoke(sender, e); }
        public event EventHandler AfterInsert;
        internal void RaiseOnAfterInsert(object sender, EventArgs e) { AfterInsert?.Invoke(sender, e); }
        public event EventHandler AfterUpdate;
        internal void RaiseOnAfterUpdate(object sender, EventArgs e) { AfterUpdate?.Invoke(sender, e); }
        public event DDataGridEvents_BeforeColEditEventHandler BeforeColEdit;
        internal void RaiseOnBeforeColEdit(object sender, DDataGridEvents_BeforeColEditEvent e) { BeforeColEdit?.Invoke(sender, e); }
        public event DDataGridEvents_BeforeColUpdateEventHandler BeforeColUpdate;
        internal void RaiseOnBeforeColUpdate(object sender, DDataGridEvents_BeforeColUpdateEvent e) { BeforeColUpdate?.Invoke(sender, e); }
        public event DDataGridEvents_BeforeDeleteEventHandler BeforeDelete;
        /// <summary>
        /// Every handler receives the same event object, so a value one handler writes to its
        /// cancel field is seen by the next, and the last write stands when this method returns.
        /// For example, if one handler sets -1 and a later one sets 0, cancel ends as 0. With no
        /// handlers, e is left as it was passed in.
        /// </summary>
        internal void RaiseOnBeforeDelete(object sender, DDataGridEvents_BeforeDeleteEvent e) { BeforeDelete?.Invoke(sender, e); }
        public event DDataGridEvents_BeforeInsertEventHandler BeforeInsert;
        internal void RaiseOnBeforeInsert(object sender, DDataGridEvents_BeforeInsertEvent e) { BeforeInsert?.Invoke(sender, e); }
        public event DDataGridEvents_BeforeUpdateEventHandler BeforeUpdate;
        internal void RaiseOnBeforeUpdate(object sender, DDataGridEvents_BeforeUpdateEvent e) { BeforeUpdate?.Invoke(sender, e); }
        public event DDataGridEvents_ButtonClickEventHandler ButtonClick;
        internal void RaiseOnButtonClick(object sender, DDataGridEvents_ButtonClickEvent e) { ButtonClick?.Invoke(sender, e); }
        public event EventHandler Change;
        internal void RaiseOnChange(object sender, EventArgs e) { Change?.Invoke(sender, e); }
        public event DDataGridEvents_ColEditEventHandler ColEdit;
        internal void RaiseOnColEdit(object sender, DDataGridEvents_ColEditEvent e) { ColEdit?.Invoke(sender, e); }
        public event DDataGridEvents_ColResizeEventHandler ColResize;
        internal void RaiseOnColResize(object sender, DDataGridEvents_ColResizeEvent e) { ColResize?.Invoke(sender, e); }
        public event EventHandler DblClick;
        internal void RaiseOnDblClick(object sender, EventArgs e) { DblClick?.Invoke(sender, e); }
        public event DDataGridEvents_ErrorEventHandler Error;
        /// <summary>
        /// This method returns nothing, so what handlers leave in e after the call is its only
        /// result. The same holds for the other events whose DDataGridEvents method has a ref
        /// parameter.
        /// </summary>
        internal void RaiseOnError(object sender, DDataGridEvents_ErrorEvent e) { Error?.Invoke(sender, e); }
        public event DDataGridEvents_HeadClickEventHandler HeadClick;
        internal void RaiseOnHeadClick(object sender, DDataGridEvents_HeadClickEvent e) { HeadClick?.Invoke(sender, e); }
        public event DDataGridEvents_KeyDownEventHandler KeyDownEvent;
        internal void RaiseOnKeyDownEvent(object sender, DDataGridEvents_KeyDownEvent e) { KeyDownEvent?.Invoke(sender, e); }
        public event DDataGridEvents_KeyPressEventHandler KeyPressEvent;
        internal void RaiseOnKeyPressEvent(object sender, DDataGridEvents_KeyPressEvent e) { KeyPressEvent?.Invoke(sender, e); }
        public event DDataGridEvents_KeyUpEventHandler KeyUpEvent;
        internal void RaiseOnKeyUpEvent(object sender, DDataGridEvents_KeyUpEvent e) { KeyUpEvent?.Invoke(sender, e); }
        public event DDataGridEvents_MouseMoveEventHandler MouseMoveEvent;
        internal void RaiseOnMouseMoveEvent(object sender, DDataGridEvents_MouseMoveEvent e) { MouseMoveEvent?.Invoke(sender, e); }
        public event DDataGridEvents_MouseDownEventHandler MouseDownEvent;
        internal void RaiseOnMouseDownEvent(object sender, DDataGridEvents_MouseDownEvent e) { MouseDownEvent?.Invoke(sender, e); }
        public event DDataGridEvents_MouseUpEventHandler MouseUpEvent;
        internal void RaiseOnMouseUpEvent(object sender, DDataGridEvents_MouseUpEvent e) { MouseUpEvent?.Invoke(sender, e); }
        public event EventHandler OnAddNew;
        /// <summary>
        /// The Raise method here is named RaiseOnOnAddNew because every Raise method in this class
        /// is RaiseOn followed by the full event name.
        /// </summary>
        internal void RaiseOnOnAddNew(object sender, EventArgs e) { OnAddNew?.Invoke(sender, e); }
        public event DDataGridEvents_RowColChangeEventHandler RowColChange;
        internal void RaiseOnRowColChange(object sender, DDataGridEvents_RowColChangeEvent e) { RowColChange?.Invoke(sender, e); }
        public event DDataGridEvents_RowResizeEventHandler RowResize;
        internal void RaiseOnRowResize(object sender, DDataGridEvents_RowResizeEvent e) { RowResize?.Invoke(sender, e); }
        public event DDataGridEvents_ScrollEventHandler ScrollEvent;
        /// <summary>
        /// The sender argument is passed through unchanged, so handlers see whatever object the
        /// caller supplied, which need not be this grid.
        /// </summary>
        internal void RaiseOnScrollEvent(object sender, DDataGridEvents_ScrollEvent e) { ScrollEvent?.Invoke(sender, e); }
    }
}
