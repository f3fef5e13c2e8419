// Stand-in for the DataGrid ActiveX control's event source interface, which can't be had here.
// It holds only the 30 methods AxDataGridEventMulticaster (AxMSDataGridLib.cs) implements, with the types it uses.
namespace MSDataGridLib
{
    /// <summary>
    /// An implementer must supply all 30 methods. Only the ref parameters carry values back to the
    /// caller, and every other parameter is input only.
    /// </summary>
    public interface DDataGridEvents
    {
        void SelChange(ref short cancel);
        void SplitChange();
        void Click();
        void AfterColEdit(short colIndex);
        void AfterColUpdate(short colIndex);
        void AfterDelete();
        void AfterInsert();
        void AfterUpdate();
        void BeforeColEdit(short colIndex, short keyAscii, ref short cancel);
        /// <summary>
        /// The implementer may replace both oldValue and cancel, so the caller must read each again
        /// after the call.
        /// </summary>
        void BeforeColUpdate(short colIndex, ref object oldValue, ref short cancel);
        /// <summary>
        /// The caller sets cancel before the call and reads it afterwards. In the example it goes
        /// in as 0 and comes back as -1 because a handler set it.
        /// </summary>
        void BeforeDelete(ref short cancel);
        void BeforeInsert(ref short cancel);
        void BeforeUpdate(ref short cancel);
        void ButtonClick(short colIndex);
        void Change();
        void ColEdit(short colIndex);
        void ColResize(short colIndex, ref short cancel);
        void DblClick();
        void Error(short dataError, ref short response);
        void HeadClick(short colIndex);
        void KeyDown(ref short keyCode, short shift);
        void KeyPress(ref short keyAscii);
        void KeyUp(ref short keyCode, short shift);
        void MouseMove(short button, short shift, int x, int y);
        void MouseDown(short button, short shift, int x, int y);
        void MouseUp(short button, short shift, int x, int y);
        void OnAddNew();
        void RowColChange(ref object lastRow, short lastCol);
        void RowResize(ref short cancel);
        void Scroll(ref short cancel);
    }
}
