/*
 * Checks the AxGlg wrapper while it hosts no control. The first test attaches a handler to each of
 * the ten events, then drives them by calling the matching _DGlgEvents methods on an
 * AxGlgEventMulticaster built over the wrapper. Every handler must receive the wrapper as sender
 * and the call's arguments on its event-args object, in call order. The second test reads one
 * property, sets another and calls one method. Each must throw AxHost.InvalidActiveXStateException
 * whose text names that member.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using AxGlgoleLib;
using Xunit;

namespace AxGlgoleLib.Tests
{
    // AxGlg without its ActiveX control, which Mono can't create: events come in through the multicaster.
    public class AxGlgTests
    {
        [Fact]
        public void EveryEventReachesItsHandlerWithItsArguments()
        {
            using (var glg = new AxGlg())
            {
                // Handlers append here in the order they run, so the final Assert.Equal checks
                // that each event fired once, in call order, and under its own name.
                var seen = new List<string>();
                // Every handler goes through this: the sender must be the AxGlg itself, not the
                // multicaster. The recorded line is the event name, a space, then the values, so
                // events without arguments record a trailing space, as in "Ready ".
                Action<string, object, string> note = (name, sender, values) =>
                {
                    Assert.Same(glg, sender);
                    seen.Add(name + " " + values);
                };
                glg.Input += (s, e) => note("Input", s, string.Join("|", e.format, e.origin, e.fullOrigin, e.action, e.subAction));
                glg.SelectEvent += (s, e) => note("Select", s, e.selected_name + "|" + e.button);
                glg.Ready += (s, e) => note("Ready", s, "");
                glg.Select2 += (s, e) => note("Select2", s, e.selected_name_array + "|" + e.button);
                glg.Trace += (s, e) => note("Trace", s, string.Join("|", e.top_viewport, e.viewport, e.window, e.message, e.wParam, e.lParam));
                glg.Input2 += (s, e) => note("Input2", s, e.message_obj.ToString());
                glg.VCallback += (s, e) => note("VCallback", s, "");
                glg.HCallback += (s, e) => note("HCallback", s, "");
                glg.Trace2 += (s, e) => note("Trace2", s, string.Join("|", e.top_viewport, e.viewport, e.window, e.message, e.wParam, e.lParam));
                glg.Alarm += (s, e) => note("Alarm", s, string.Join("|", e.data_object, e.alarm_object, e.alarm_label, e.action, e.subAction, e.reserver));

                // The multicaster is used only through the sink interface the ActiveX control
                // would call, so each call below stands in for one event coming from the control.
                GlgoleLib._DGlgEvents control = new AxGlgEventMulticaster(glg);
                control.Input("f", "o", "fo", "a", "sa");
                control.Select("name", 2);
                control.Ready();
                control.Select2(3, 4);
                control.Trace(1, 2, 3, 4, 5, 6);
                // Input2's argument arrives as message_obj and is recorded through ToString, so 7
                // becomes "Input2 7".
                control.Input2(7);
                control.VCallback();
                control.HCallback();
                control.Trace2(6, 5, 4, 3, 2, 1);
                control.Alarm(8, 9, "label", "act", "sub", 10);

                Assert.Equal(new[]
                {
                    "Input f|o|fo|a|sa", "Select name|2", "Ready ", "Select2 3|4", "Trace 1|2|3|4|5|6", "Input2 7",
                    "VCallback ", "HCallback ", "Trace2 6|5|4|3|2|1", "Alarm 8|9|label|act|sub|10",
                }, seen);
            }
        }

        [Fact]
        public void WithoutTheControlPropertiesAndMethodsReportIt()
        {
            using (var glg = new AxGlg())
            {
                // Reading, writing and calling all fail the same way without a control; the test
                // requires only that the exception text contains the member name.
                var get = Assert.Throws<AxHost.InvalidActiveXStateException>(() => glg.DrawingFile);
                Assert.Contains("DrawingFile", get.ToString());
                var set = Assert.Throws<AxHost.InvalidActiveXStateException>(() => glg.UpdatePeriod = 5);
                Assert.Contains("UpdatePeriod", set.ToString());
                double x = 0, y = 0, z = 0;
                var call = Assert.Throws<AxHost.InvalidActiveXStateException>(() => glg.GetGTag("tag", ref x, ref y, ref z));
                Assert.Contains("GetGTag", call.ToString());
            }
        }
    }
}
