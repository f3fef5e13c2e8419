/*
 * Drives AxDataGridEventMulticaster through its DDataGridEvents methods, as the grid control
 * would, and checks what handlers on the AxDataGrid wrapper receive and what they write back
 * through ref arguments. xUnit builds a new instance for each test, so each test gets its own grid
 * and multicaster from the constructor. The cases cover cancel flags, response and key values, old
 * values and last rows, several handlers on one event, events with no values and read-only values.
 */
using System;
using System.Collections.Generic;
using AxMSDataGridLib;
using MSDataGridLib;
using Xunit;

public class MulticasterTests
{
    readonly AxDataGrid grid = new AxDataGrid();
    readonly DDataGridEvents control;   // the multicaster, called as the control calls it

    public MulticasterTests() { control = new AxDataGridEventMulticaster(grid); }

    [Fact]
    public void HandlersCancelReachesTheControl()
    {
        // Each handler sets cancel to -1, so a -1 read back after a call shows that the value went
        // from the handler's args to the caller.
        grid.SelChange += (s, e) => e.cancel = -1;
        grid.BeforeColEdit += (s, e) => e.cancel = -1;
        grid.BeforeDelete += (s, e) => e.cancel = -1;
        grid.BeforeInsert += (s, e) => e.cancel = -1;
        grid.BeforeUpdate += (s, e) => e.cancel = -1;
        grid.ColResize += (s, e) => e.cancel = -1;
        grid.RowResize += (s, e) => e.cancel = -1;
        grid.ScrollEvent += (s, e) => e.cancel = -1;
        // An Action cannot take a ref parameter, so each call passes the V field of a Ref object
        // by ref, and the field then holds what the multicaster wrote back. control.Scroll is
        // matched by grid.ScrollEvent.
        var calls = new List<Action<Ref>> {
            r => control.SelChange(ref r.V), r => control.BeforeColEdit(1, 65, ref r.V),
            r => control.BeforeDelete(ref r.V), r => control.BeforeInsert(ref r.V),
            r => control.BeforeUpdate(ref r.V), r => control.ColResize(2, ref r.V),
            r => control.RowResize(ref r.V), r => control.Scroll(ref r.V) };
        // Each call gets a new Ref whose V starts at 0.
        foreach (var call in calls) { var r = new Ref(); call(r); Assert.Equal(-1, r.V); }
    }

    [Fact]
    public void HandlersResponseKeyCodeKeyAsciiOldValueAndLastRowReachTheControl()
    {
        grid.Error += (s, e) => { Assert.Equal(7, e.dataError); e.response = 0; };
        grid.KeyDownEvent += (s, e) => e.keyCode = 0;
        // Adding shift checks that the read-only value arrives along with keyCode: 13 + 1 gives
        // 14.
        grid.KeyUpEvent += (s, e) => e.keyCode = (short)(e.keyCode + e.shift);
        grid.KeyPressEvent += (s, e) => e.keyAscii = 66;
        // Asserting "old" checks the incoming value; writing "kept" and cancel = 1 checks that
        // both ref values come back.
        grid.BeforeColUpdate += (s, e) => { Assert.Equal("old", e.oldValue); e.oldValue = "kept"; e.cancel = 1; };
        grid.RowColChange += (s, e) => e.lastRow = 5;
        short response = 1, down = 13, up = 13, ascii = 65, cancel = 0;
        object oldValue = "old", lastRow = 4;
        control.Error(7, ref response);
        control.KeyDown(ref down, 1);
        control.KeyUp(ref up, 1);
        control.KeyPress(ref ascii);
        control.BeforeColUpdate(3, ref oldValue, ref cancel);
        control.RowColChange(ref lastRow, 2);
        // Traced: response 1 becomes 0, down 13 becomes 0, up 13 becomes 14, ascii 65 becomes 66,
        // oldValue "old" becomes "kept", cancel 0 becomes 1 and lastRow 4 becomes 5. The shorts
        // are cast to int so that they compare equal to the boxed int literals.
        Assert.Equal(new object[] { 0, 0, 14, 66, "kept", 1, 5 }, new object[] { (int)response, (int)down, (int)up, (int)ascii, oldValue, (int)cancel, lastRow });
    }

    [Fact]
    public void HandlersShareOneHolderSoTheLastValueWins_AndWithoutHandlersTheValueStays()
    {
        // With no handlers attached, the value passed in comes back unchanged.
        short cancel = 0;
        control.BeforeDelete(ref cancel);
        Assert.Equal(0, cancel);
        short seen = 99;
        // Handlers run in the order they were added and share one args object, so the second sees
        // the -1 set by the first. The 0 it writes is what reaches the caller.
        grid.BeforeDelete += (s, e) => e.cancel = -1;
        grid.BeforeDelete += (s, e) => { seen = e.cancel; e.cancel = 0; };
        control.BeforeDelete(ref cancel);
        Assert.Equal(-1, seen);
        Assert.Equal(0, cancel);
    }

    [Fact]
    public void EventsWithNoValuesReachTheirHandlers()
    {
        var seen = new List<string>();
        // Builds one handler for each event name. Each handler also checks that the sender is the
        // wrapper grid.
        EventHandler h(string name) => (s, e) => { Assert.Same(grid, s); seen.Add(name); };
        grid.SplitChange += h("SplitChange"); grid.ClickEvent += h("Click"); grid.AfterDelete += h("AfterDelete");
        grid.AfterInsert += h("AfterInsert"); grid.AfterUpdate += h("AfterUpdate"); grid.Change += h("Change");
        grid.DblClick += h("DblClick"); grid.OnAddNew += h("OnAddNew");
        control.SplitChange(); control.Click(); control.AfterDelete(); control.AfterInsert();
        control.AfterUpdate(); control.Change(); control.DblClick(); control.OnAddNew();
        Assert.Equal(new[] { "SplitChange", "Click", "AfterDelete", "AfterInsert", "AfterUpdate", "Change", "DblClick", "OnAddNew" }, seen);
    }

    [Fact]
    public void ReadOnlyValuesReachTheirHandlers()
    {
        var seen = new List<string>();
        grid.AfterColEdit += (s, e) => seen.Add("AfterColEdit " + e.colIndex);
        grid.AfterColUpdate += (s, e) => seen.Add("AfterColUpdate " + e.colIndex);
        grid.ButtonClick += (s, e) => seen.Add("ButtonClick " + e.colIndex);
        grid.ColEdit += (s, e) => seen.Add("ColEdit " + e.colIndex);
        grid.HeadClick += (s, e) => seen.Add("HeadClick " + e.colIndex);
        grid.MouseDownEvent += (s, e) => seen.Add($"MouseDown {e.button} {e.shift} {e.x} {e.y}");
        grid.MouseMoveEvent += (s, e) => seen.Add($"MouseMove {e.button} {e.shift} {e.x} {e.y}");
        grid.MouseUpEvent += (s, e) => seen.Add($"MouseUp {e.button} {e.shift} {e.x} {e.y}");
        control.AfterColEdit(1); control.AfterColUpdate(2); control.ButtonClick(3); control.ColEdit(4); control.HeadClick(5);
        control.MouseDown(1, 2, 30, 40); control.MouseMove(0, 0, 31, 41); control.MouseUp(1, 0, 32, 42);
        Assert.Equal(new[] { "AfterColEdit 1", "AfterColUpdate 2", "ButtonClick 3", "ColEdit 4", "HeadClick 5",
            "MouseDown 1 2 30 40", "MouseMove 0 0 31 41", "MouseUp 1 0 32 42" }, seen);
    }

    /// <summary>
    /// A holder whose field can be passed by ref from inside a lambda.
    /// </summary>
    class Ref { public short V; }
}
