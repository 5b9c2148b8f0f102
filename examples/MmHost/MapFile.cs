/*
 * Builds a document from an indented outline and writes a readable dump of one. Load reads the
 * lines once, keeping a stack of indentation and topic pairs so each new topic goes under the
 * nearest earlier topic with less indentation, and passes each @ line with the current topic to
 * SetData. Print walks the topics in Range order, listing text, selection mark, notes, icons,
 * labels, task and attributes, then the marker groups and undo captions.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using Elnerex.MindManager.Interop;

namespace MmHost
{
    // Reads a map from an outline file and prints a map. In the file, each line is a topic, its
    // indentation giving its place (the first topic is the central one); a line that begins with
    // "@" gives data of the topic above it (see the README); "#" begins a comment line.
    static class MapFile
    {
        public static Document Load(Application application, string path)
        {
            Document document = application.NewDocument(Path.GetFileNameWithoutExtension(path));
            // Indentation and topic of each open ancestor; the central topic stays at the bottom.
            var parents = new Stack<KeyValuePair<int, Topic>>();
            Topic topic = null;
            foreach (string raw in File.ReadAllLines(path))
            {
                string line = raw.Trim();
                // Counts leading whitespace characters, so a tab weighs the same as one space.
                int indent = raw.Length - raw.TrimStart().Length;
                if (line.Length == 0 || line.StartsWith("#")) continue;
                if (line.StartsWith("@"))
                {
                    // The added space gives IndexOf a split point even without a value: "@note hi"
                    // gives space 5, key "note" and value "hi"; "@note" also gives 5, and Math.Min
                    // makes the value empty.
                    int space = (line + " ").IndexOf(' ');
                    SetData(document, topic, line.Substring(1, space - 1), line.Substring(Math.Min(space + 1, line.Length)).Trim());
                    continue;
                }
                // The first topic line renames the central topic, whatever its indentation.
                if (topic == null)
                {
                    topic = document.CentralTopic;
                    topic.Text = line;
                }
                else
                {
                    while (parents.Peek().Key >= indent && parents.Count > 1) parents.Pop();
                    topic = parents.Peek().Value.AddSubTopic(line);
                }
                // Every topic is pushed so later lines can pop back to it. Example: with indents
                // 0, 2, 4, 2 the fourth line goes beside the second, since the pop loop removes
                // the entries at 4 and 2; Count > 1 keeps the central entry.
                parents.Push(new KeyValuePair<int, Topic>(indent, topic));
            }
            return document;
        }

        static void SetData(Document document, Topic topic, string key, string value)
        {
            switch (key)
            {
                // Each further @note is appended on a new line.
                case "note": topic.Notes.Text += (topic.Notes.Text.Length > 0 ? Environment.NewLine : "") + value; break;
                case "icon": topic.UserIcons.AddStockIcon(StockIcon(value)); break;
                case "label": topic.TextLabels().AddTextLabel(value); break;
                case "priority": topic.Task.Priority = (MmTaskPriority)int.Parse(value); break;
                case "complete": topic.Task.Complete = int.Parse(value); break;
                // Dates and the duration parse with the invariant culture, so "1.5" hours reads
                // the same on any system.
                case "start": topic.Task.StartDate = DateTime.Parse(value, CultureInfo.InvariantCulture); break;
                case "due": topic.Task.DueDate = DateTime.Parse(value, CultureInfo.InvariantCulture); break;
                case "duration": topic.Task.DurationInHours = double.Parse(value, CultureInfo.InvariantCulture); break;
                case "resources": topic.Task.Resources = value; break;
                case "categories": topic.Task.Categories = value; break;
                case "attr":
                    // At most three parts, namespace, name and value: "ns k a b" sets k to "a b",
                    // and a missing value becomes empty.
                    string[] parts = value.Split(new[] { ' ' }, 3);
                    topic.Attributes(parts[0]).SetAttributeValue(parts[1], parts.Length > 2 ? parts[2] : "");
                    break;
                case "labelgroup":
                case "icongroup":
                    // Text before the first colon names the group; the comma list after it gives
                    // the markers, with blank entries dropped.
                    int colon = value.IndexOf(':');
                    string[] markers = value.Substring(colon + 1).Split(',').Select(s => s.Trim()).Where(s => s.Length > 0).ToArray();
                    MapMarkerGroup group = key == "labelgroup"
                        ? document.MapMarkerGroups.AddTextLabelMarkerGroup(value.Substring(0, colon).Trim())
                        : document.MapMarkerGroups.AddIconMarkerGroup(value.Substring(0, colon).Trim());
                    foreach (string marker in markers)
                    {
                        // Icon markers are written icon=label; with no = the single part serves as
                        // both icon and label. Label markers keep their whole text.
                        string[] iconAndLabel = marker.Split('=');
                        if (key == "labelgroup") group.AddTextLabelMarker(marker);
                        else group.AddStockIconMarker(iconAndLabel.Last().Trim(), StockIcon(iconAndLabel[0].Trim()));
                    }
                    break;
                default: throw new FormatException("unknown data @" + key);
            }
        }

        /// <summary>
        /// Prefix and case are optional, so NAME and mmStockIconNAME parse to the same value;
        /// unknown names make Enum.Parse throw.
        /// </summary>
        static MmStockIcon StockIcon(string name) =>
            (MmStockIcon)Enum.Parse(typeof(MmStockIcon), name.StartsWith("mmStockIcon") ? name : "mmStockIcon" + name, true);

        public static void Print(Document document, TextWriter output)
        {
            output.WriteLine("map " + document.Name);
            int number = 0;
            foreach (Topic topic in document.Range())
            {
                // Two spaces per Level for the topic line, and four more for its details.
                string indent = new string(' ', 2 * topic.Level);
                bool selected = document.Selection.Cast<DocumentObject>().Contains(topic);
                // Numbers count from 1 in Range order; selected topics get a * after the number.
                output.WriteLine(indent + "[" + ++number + "]" + (selected ? "* " : " ") + topic.Text);
                indent += "    ";
                // Line breaks in notes show as " / " to keep each detail on one line.
                if (topic.Notes.Text.Length > 0) output.WriteLine(indent + "note: " + topic.Notes.Text.Replace(Environment.NewLine, " / "));
                Icons icons = topic.Icons();
                if (icons.Count > 0) output.WriteLine(indent + "icons: " + string.Join(", ", icons.Cast<Icon>().Select(i => i.Name)));
                TextLabels labels = topic.TextLabels();
                if (labels.Count > 0) output.WriteLine(indent + "labels: " + string.Join(", ", labels.Cast<TextLabel>().Select(l => l.Name)));
                if (!topic.Task.IsEmpty) output.WriteLine(indent + "task: " + TaskText(topic.Task));
                foreach (var ns in topic.AttributeNamespaces.Where(n => n.Value.Values.Count > 0))
                    output.WriteLine(indent + "attributes " + ns.Key + ": " + string.Join("; ", ns.Value.Values.Select(a => a.Key + "=" + a.Value)));
            }
            foreach (MapMarkerGroup group in document.MapMarkerGroups)
                output.WriteLine("marker group " + group.Name + " (type " + (int)group.Type + "): "
                    + string.Join(", ", group.Cast<MapMarker>().Select(m => m.Label + (m.Icon != null ? "=" + m.Icon.Name : ""))));
            output.WriteLine("undo: " + string.Join(", ", document.UndoCaptions));
        }

        static string TaskText(Task task)
        {
            var parts = new List<string>();
            if (task.Priority != MmTaskPriority.mmTaskPriorityNone) parts.Add("priority " + (int)task.Priority);
            if (task.Complete >= 0) parts.Add("complete " + task.Complete + "%");
            // The host's null date, 1899-12-30, is no date.
            if (task.StartDate != new DateTime(1899, 12, 30)) parts.Add("start " + task.StartDate.ToString("yyyy-MM-dd"));
            if (task.DueDate != new DateTime(1899, 12, 30)) parts.Add("due " + task.DueDate.ToString("yyyy-MM-dd"));
            if (task.DurationInHours != 0) parts.Add("duration " + task.DurationInHours + "h");
            if (task.Resources.Length > 0) parts.Add("resources " + task.Resources);
            if (task.Categories.Length > 0) parts.Add("categories " + task.Categories);
            return string.Join(", ", parts);
        }
    }
}
