// Stand-in for Microsoft's Small Basic library (not served by any registry), written from the calls
// in src/_SmallBasicProgram.cs: the value type that holds text, a number or an array in one value.
using System;
using System.Collections.Generic;
using System.Globalization;

namespace Microsoft.SmallBasic.Library
{
    public struct Primitive
    {
        private readonly string text;
        private readonly Dictionary<string, Primitive> items;

        private Primitive(string text, Dictionary<string, Primitive> items)
        {
            this.text = text;
            this.items = items;
        }

        private bool IsNumber => double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out _);

        /// <summary>Text that reads as no number counts as 0.</summary>
        internal double Number =>
            double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out double number) ? number : 0;

        internal int Count => items == null ? 0 : items.Count;

        public override string ToString() => text ?? "";

        public static implicit operator Primitive(string text) => new Primitive(text, null);

        public static implicit operator Primitive(double number) =>
            new Primitive(number.ToString(CultureInfo.InvariantCulture), null);

        private static Primitive Truth(bool value) => value ? "True" : "False";

        public static bool ConvertToBoolean(Primitive value) =>
            string.Equals(value.text, "True", StringComparison.OrdinalIgnoreCase);

        public static Primitive op_And(Primitive left, Primitive right) =>
            Truth(ConvertToBoolean(left) && ConvertToBoolean(right));

        public static Primitive op_Or(Primitive left, Primitive right) =>
            Truth(ConvertToBoolean(left) || ConvertToBoolean(right));

        /// <summary>Two numbers add up; anything else is joined as text, as in a path.</summary>
        public static Primitive operator +(Primitive left, Primitive right) =>
            left.IsNumber && right.IsNumber ? left.Number + right.Number : (Primitive)(left.ToString() + right.ToString());

        public static Primitive operator -(Primitive left, Primitive right) => left.Number - right.Number;

        public static Primitive operator *(Primitive left, Primitive right) => left.Number * right.Number;

        public static Primitive operator /(Primitive left, Primitive right) => left.Number / right.Number;

        /// <summary>Numbers compare by value, text without regard to case.</summary>
        public static Primitive operator ==(Primitive left, Primitive right) =>
            Truth(left.IsNumber && right.IsNumber
                ? left.Number == right.Number
                : string.Equals(left.ToString(), right.ToString(), StringComparison.OrdinalIgnoreCase));

        public static Primitive operator !=(Primitive left, Primitive right) => Truth(!ConvertToBoolean(left == right));

        public static Primitive operator <(Primitive left, Primitive right) => Truth(left.Number < right.Number);

        public static Primitive operator >(Primitive left, Primitive right) => Truth(left.Number > right.Number);

        public static Primitive operator <=(Primitive left, Primitive right) => Truth(left.Number <= right.Number);

        public static Primitive operator >=(Primitive left, Primitive right) => Truth(left.Number >= right.Number);

        /// <summary>An empty value for a missing index or for a value that is no array.</summary>
        public static Primitive GetArrayValue(Primitive array, Primitive index) =>
            array.items != null && array.items.TryGetValue(index.ToString(), out Primitive value) ? value : default(Primitive);

        /// <summary>Returns a copy of the array with the value set; the array given is left as it was.</summary>
        public static Primitive SetArrayValue(Primitive value, Primitive array, Primitive index)
        {
            var items = array.items == null ? new Dictionary<string, Primitive>() : new Dictionary<string, Primitive>(array.items);
            items[index.ToString()] = value;
            return new Primitive(null, items);
        }
    }
}
