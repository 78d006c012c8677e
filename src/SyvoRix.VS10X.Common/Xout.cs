/*
 * Static logger that writes to the debugger output through OutputDebugString, with a stopwatch
 * keyed by caller-chosen ids. Each message is split on newlines. Every line gets the "CS10: "
 * prefix, plus four spaces while the shared indent flag is set. Timing for an id goes Start, then
 * optional Intermediate calls, then Stop. Intermediate and Stop do nothing for an id that has no
 * start entry.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Windows;

namespace SyvoRix.VS10X.Common
{
    public class Xout
    {
        private const string FILTER = "CS10: ";
        private const string INDENT = "    ";
        /// <summary>
        /// Shared indent switch read by _Prefix; several overloads set it for a single message.
        /// </summary>
        private static bool _useIndent;
        [DllImport("kernel32.dll", EntryPoint = "OutputDebugString", CharSet = CharSet.Auto)]
        private static extern void OutputDebugString(string message);

        /// <summary>
        /// Start ticks per id; an entry exists only between LogDurationStart and LogDurationStop.
        /// </summary>
        private static Dictionary<string, long> _startTicks = new Dictionary<string, long>();
        private static Dictionary<string, long> _lastIntermediateTicks = new Dictionary<string, long>();

        public static void Indent()
        {
            _useIndent = true;
        }

        public static void Unindent()
        {
            _useIndent = false;
        }

        /// <summary>
        /// For example, "x" becomes "CS10: x", or "CS10:     x" with indent on.
        /// </summary>
        private static string _Prefix(string s)
        {
            return string.Format("{0}{1}{2}", FILTER, _useIndent ? INDENT : "", s);
        }

        public static void LogInf(string description)
        {
            // Each line of a multi-line message, such as a stack trace, gets its own prefix.
            string[] singleDs = description.Split(new char[]{'\n'});
            foreach(string d in singleDs)
                OutputDebugString(_Prefix(d));
        }

        public static void LogInf(object description)
        {
            string[] singleDs = description.ToString().Split(new char[] { '\n' });
            foreach (string d in singleDs)
                OutputDebugString(_Prefix(d));
        }

        public static void LogInf(bool indentTemporarily, string description)
        {
            // Forces indenting for this message, then restores the earlier setting.
            bool backup = _useIndent;
            _useIndent = true;
            LogInf(description);
            _useIndent = backup;
        }

        public static void LogInf(string format, params object[] list)
        {
            LogInf(String.Format(format, list));
        }
        public static void LogInf(bool indentTemporarily, string format, params object[] list)
        {
            // Turns indenting on for this message and off afterwards, whatever the earlier setting
            // was.
            _useIndent = true;
            LogInf(String.Format(format, list));
            _useIndent = false;
        }
        public static void LogExc(Exception exception)
        {
            LogExc(null, exception);
        }
        public static void LogExc(string format, Exception exception, params object[] list)
        {
            LogExc(String.Format(format, list), exception);
        }
        public static void LogExc(string description, Exception exception)
        {
            try
            {
                // Logs the message and stack trace between separators, then recurses into the
                // inner exception with indent on, so the chain is logged outermost first.
                string usedDescription = String.IsNullOrEmpty(description) ? "(no description)" : description;
                LogInf("----------------------------------------------------------------");
                if (exception != null) LogInf(String.Format("[EXC] {0}\n{1}\n{2}", usedDescription, exception.Message, exception.StackTrace));
                else LogInf(String.Format("[EXC] {0}", usedDescription));
                LogInf("----------------------------------------------------------------");
                if (exception != null)
                {
                    if (exception.InnerException != null)
                    {
                        bool backupIndent = _useIndent;
                        _useIndent = true;
                        LogExc("Inner exception", exception.InnerException);
                        _useIndent = backupIndent;
                    }
                }
            }
            catch (Exception exc)
            {
                // A failure inside the logger itself is shown in a message box instead of being
                // rethrown.
                MessageBox.Show("Exception in exception handler " + exc.Message);
            }
        }

        public static void LogDurationStart(string id)
        {
            LogDurationStart(id, "");
        }

        /// <summary>
        /// Restarts the id, removing old entries first because Dictionary.Add throws on a duplicate
        /// key.
        /// </summary>
        public static void LogDurationStart(string id, string description)
        {
            long time;
            if (_startTicks.TryGetValue(id, out time))
            {
                _startTicks.Remove(id);
            }
            if (_lastIntermediateTicks.ContainsKey(id))
            {
                _lastIntermediateTicks.Remove(id);
            }

            time = DateTime.Now.Ticks;
            _startTicks.Add(id, time);
            if (description == null) description = string.Empty;
            LogInf("Timing [{0}] (start) {1}", id, description);
        }

        /// <summary>
        /// Logs the time since start and, from the second report on, the gap since the previous
        /// one. With reports at 50 ms and 80 ms, the second logs 80 ms so far and 30 ms since the
        /// last report. An empty description logs nothing.
        /// </summary>
        public static void LogDurationIntermediate(string id, string description)
        {
            if (!_startTicks.ContainsKey(id))
            {
                return;
            }
            if (string.IsNullOrEmpty(description))
            {
                return;
            }

            long time;
            _startTicks.TryGetValue(id, out time);
            long lastIntermediateTime = 0;
            _lastIntermediateTicks.TryGetValue(id, out lastIntermediateTime);

            string s = "";
            if (lastIntermediateTime > 0)
            {
                double d = _DurationNow(lastIntermediateTime);
                s = string.Format(", since last intermediate: {0}", d);
                _lastIntermediateTicks.Remove(id);
            }
            _lastIntermediateTicks.Add(id, DateTime.Now.Ticks);

            LogInf("Timing [{0}] {1}, it took: {2} ms so far{3}", id, description, _DurationNow(time), s);
        }

        public static void LogDurationStop(string id)
        {
            LogDurationStop(id, "");
        }

        public static void LogDurationStop(string id, string description)
        {
            // Removes the start entry, so a repeated Stop logs nothing; the next Start clears the
            // intermediate entry.
            if (!_startTicks.ContainsKey(id))
            {
                return;
            }

            long time;
            _startTicks.TryGetValue(id, out time);
            _startTicks.Remove(id);

            long lastIntermediateTime = 0;
            _lastIntermediateTicks.TryGetValue(id, out lastIntermediateTime);

            string s = "";
            if (lastIntermediateTime > 0)
            {
                double d = _DurationNow(lastIntermediateTime);
                s = string.Format(", since last intermediate: {0}", d);
            }

            if (description == null) description = string.Empty;
            LogInf("Timing [{0}] (end) {1}, total time: {2} ms{3}", id, description, _DurationNow(time), s);
        }

        /// <summary>
        /// A tick is 100 ns, so 10,000 ticks equal 1 ms.
        /// </summary>
        private static double _DurationNow(long startTicks)
        {
            return new TimeSpan(DateTime.Now.Ticks - startTicks).TotalMilliseconds;
        }



        /// <summary>
        /// startTicks must come from DateTime.Now.Ticks to match _DurationNow; F0 rounds, so 12.6
        /// ms prints as 13.
        /// </summary>
        public static void LogDurationCustom(string description, long startTicks)
        {
            LogInf(String.Format("{0} {1:F0} milliseconds", description, _DurationNow(startTicks)));
        }

    }
}
