/*
 * Wraps a program's argument array for case-insensitive lookups, lets arguments be appended later,
 * and reads a non-negative integer from the console.
 */
using System;
using System.Linq;

namespace PrileRa
{
    public class myConsoleArgs
    {
        private string[] _Arguments;

        public myConsoleArgs(string[] Arguments)
        {
            _Arguments = Arguments;
        }

        public bool isIN(params object[] Values)
        {
            bool returns = false;
            // Each value is cast to string, so a non-string argument throws InvalidCastException;
            // the loop returns true at the first match.
            foreach (string one in Values) {
                returns = isIN(one);
                if (returns == true) { return true; }
            }
            return returns;
        }

        public bool isIN(string Val)
        {
            // Both sides are lowered, so "/HELP" matches "/help".
            return (Array.Exists(_Arguments, e => e.ToLower() == Val.ToLower()));
        }

        public int ReadLineToInt()
        {
            // Returns -1 for empty input, any character but 0-9 (a leading sign too) or a number
            // past the int range.
            string line = Console.ReadLine(); if (!String.IsNullOrEmpty(line) && line.All(c => c >= '0' && c <= '9') && int.TryParse(line, out int value)) return value; else return -1;
        }

        public void Add(string Val)
        {
            // Grows the array by one element and puts the new value last, so later isIN calls see
            // it.
            Array.Resize(ref _Arguments, _Arguments.Length + 1);
            _Arguments[_Arguments.Length - 1] = Val;
        }
    }
}
