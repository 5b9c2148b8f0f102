/*
 * Attaches a console handler to each event of an AxGlg, has the multicaster fire every event once
 * with fixed sample arguments, and then tries one property read. The run returns 0 whether or not
 * that read throws, and the AxGlg is disposed when the using block ends.
 */
using System;
using System.Windows.Forms;
using AxGlgoleLib;

namespace Examples
{
    // glg (under Xvfb): an AxGlg without its ActiveX control. Its ten events are raised through an
    // AxGlgEventMulticaster, as the control would, then a property is read with no control behind it.
    static class GlgExample
    {
        public static int Run(string[] args)
        {
            using (var glg = new AxGlg())
            {
                // Each handler prints the event name, the sender's type name and the event's
                // fields in the order listed.
                glg.Input += (s, e) => Print("Input", s, e.format, e.origin, e.fullOrigin, e.action, e.subAction);
                glg.SelectEvent += (s, e) => Print("SelectEvent", s, e.selected_name, e.button);
                // Ready, VCallback and HCallback print the event-args object itself, so its
                // ToString output is what appears.
                glg.Ready += (s, e) => Print("Ready", s, e);
                glg.Select2 += (s, e) => Print("Select2", s, e.selected_name_array, e.button);
                glg.Trace += (s, e) => Print("Trace", s, e.top_viewport, e.viewport, e.window, e.message, e.wParam, e.lParam);
                glg.Input2 += (s, e) => Print("Input2", s, e.message_obj);
                glg.VCallback += (s, e) => Print("VCallback", s, e);
                glg.HCallback += (s, e) => Print("HCallback", s, e);
                glg.Trace2 += (s, e) => Print("Trace2", s, e.top_viewport, e.viewport, e.window, e.message, e.wParam, e.lParam);
                glg.Alarm += (s, e) => Print("Alarm", s, e.data_object, e.alarm_object, e.alarm_label, e.action, e.subAction, e.reserver);

                // The handlers are attached before this point on purpose: an event raised before a
                // handler is added never reaches that handler.
                var control = new AxGlgEventMulticaster(glg);
                control.Input("%s", "Button1", "Drawing/Button1", "Activate", "ValueChanged");
                control.Select("Drawing/Circle", 1);
                control.Ready();
                control.Select2(7, 3);
                control.Trace(1, 2, 3, 0x201, 4, 5);
                control.Input2(42);
                control.VCallback();
                control.HCallback();
                control.Trace2(6, 7, 8, 0x202, 9, 10);
                control.Alarm(11, 12, "HighTemp", "Alarm", "Set", 0);

                try
                {
                    // An AxHost whose ActiveX control was never created throws
                    // InvalidActiveXStateException on property access; the catch prints it instead
                    // of ending the run.
                    Console.WriteLine("DrawingFile = " + glg.DrawingFile);
                }
                catch (AxHost.InvalidActiveXStateException e)
                {
                    Console.WriteLine("DrawingFile: {0}: {1}", e.GetType().FullName, e);
                }
            }
            return 0;
        }

        static void Print(string name, object sender, params object[] values)
        {
            // {0,-12} pads the name on the right to 12 characters so the "from" column lines up;
            // string.Join calls ToString on each value and writes null values as empty.
            Console.WriteLine("{0,-12} from {1}: {2}", name, sender.GetType().Name, string.Join(", ", values));
        }
    }
}
