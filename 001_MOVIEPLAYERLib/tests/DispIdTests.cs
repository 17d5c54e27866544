/*
 * Reads each method's DispIdAttribute by reflection and checks the interop interfaces:
 * _DMoviePlayer's DispIds must be exactly -552 for AboutBox plus one each from 47 upward, and no
 * two event DispIds may repeat.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using MOVIEPLAYERLib;
using Xunit;

public class DispIdTests {
    static int DispId(MethodInfo method) => method.GetCustomAttribute<DispIdAttribute>().Value;

    [Fact]
    public void CallsTakeDispIds47To117AndAboutBoxTheStockOne() {
        var dispIds = typeof(_DMoviePlayer).GetMethods().Select(DispId).OrderBy(id => id);
        // Enumerable.Range(47, 71) gives 47 through 117, so with -552 the sorted list must hold
        // exactly 72 DispIds, with no gaps or repeats.
        Assert.Equal(new[] { -552 }.Concat(Enumerable.Range(47, 71)), dispIds);
        Assert.Equal(-552, DispId(typeof(_DMoviePlayer).GetMethod("AboutBox")));
    }

    [Fact]
    public void EventsTakeDistinctDispIds() {
        var dispIds = typeof(_DMoviePlayerEvents).GetMethods().Select(DispId).ToArray();
        Assert.Equal(dispIds.Length, dispIds.Distinct().Count());
    }
}
