/*
 * Turns a host task into the text of each task column, one property at a time. A property the task
 * does not set gives an empty string, so its cell stays blank. Dates use the current culture's
 * short date form. Durations and effort use the resource formats of their unit.
 */
using System;
using Elnerex.MindManager.Interop;

namespace Elnerex.MmExcelExportAddIn
{
    /// <summary>
    /// The task information of a topic, as the strings of the table's task columns.
    /// </summary>
    internal class TaskData
    {
        internal enum TaskProperty
        {
            Priority,
            Progress,
            StartDate,
            DueDate,
            Duration,
            Effort,
            Milestone,
            Resources,
        }

        private readonly Task _task;

        public TaskData(Task task)
        {
            _task   = task;
        }

        /// <summary>
        /// The property as the current culture writes it; an empty string if the task has no value for it.
        /// </summary>
        public string GetTaskPropertyString(TaskProperty property)
        {
            switch (property)
            {
                case TaskProperty.Priority:
                    // Only a priority above None gives a value, written as the enum's number, e.g.
                    // a priority whose value is 2 gives "2".
                    return _task.Priority > MmTaskPriority.mmTaskPriorityNone ? ((int)_task.Priority).ToString() : "";
                case TaskProperty.Progress:
                    // A negative value gives an empty cell; otherwise a percent sign is added, so
                    // 50 gives "50%".
                    return _task.Complete >= 0 ? _task.Complete + "%" : "";
                case TaskProperty.StartDate:
                    return GetDateString(_task.StartDate);
                case TaskProperty.DueDate:
                    return GetDateString(_task.DueDate);
                case TaskProperty.Duration:
                    // Zero hours means no duration. Otherwise the value is read back in the task's
                    // own unit, so a duration set in weeks is shown in weeks.
                    return _task.DurationInHours != 0 ?
                        GetDurationString(_task.GetDuration(_task.DurationUnit), _task.DurationUnit) : "";
                case TaskProperty.Effort:
                    // Effort is always shown in hours, whatever unit its duration uses.
                    return _task.EffortInHours != 0 ? GetDurationString(_task.EffortInHours, MmDurationUnit.mmHours) : "";
                case TaskProperty.Milestone:
                    return _task.Milestone ? MmExcelExportAddIn.MilestoneValue : "";
                case TaskProperty.Resources:
                    return _task.Resources;
            }

            // Reached only for a value outside the enum's named members.
            return "";
        }

        /// <summary>The host's null date, 1899-12-30, is no date.</summary>
        private static string GetDateString(DateTime date)
        {
            // ToShortDateString follows the current culture, as the CSV writer's separator does.
            return date == new DateTime(1899, 12, 30) ? "" : date.ToShortDateString();
        }

        /// <summary>
        /// Hours, weeks and months have their own formats; every other unit, days included, uses
        /// DaysFormat.
        /// </summary>
        private static string GetDurationString(double value, MmDurationUnit unit)
        {
            switch (unit)
            {
                case MmDurationUnit.mmHours:
                    return String.Format(MmExcelExportAddIn.HoursFormat, value);
                case MmDurationUnit.mmWeeks:
                    return String.Format(MmExcelExportAddIn.WeeksFormat, value);
                case MmDurationUnit.mmMonths:
                    return String.Format(MmExcelExportAddIn.MonthsFormat, value);
                default:
                    return String.Format(MmExcelExportAddIn.DaysFormat, value);
            }
        }
    }
}
