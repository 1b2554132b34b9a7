/*
 * Mutable pair of float coordinates with the same equality design as Vector: the typed Equals
 * compares both coordinates with float ==, and the object overload and both operators route
 * through it.
 */
namespace TorvoZo.Common
{
    using System;
    using System.Runtime.InteropServices;

    [StructLayout(LayoutKind.Sequential)]
    public struct VectorF : IEquatable<VectorF>
    {
        private float x;
        private float y;

        public VectorF(float x, float y)
        {
            this.x = x;
            this.y = y;
        }

        public VectorF(VectorF v1)
        {
            this.x = v1.X;
            this.y = v1.Y;
        }

        public float X
        {
            get
            {
                return this.x;
            }
            set
            {
                this.x = value;
            }
        }
        public float Y
        {
            get
            {
                return this.y;
            }
            set
            {
                this.y = value;
            }
        }

        /// <summary>
        /// Truncates each coordinate to int before the XOR, so (1.2, 2.9) hashes like (1, 2) to 3;
        /// 0.0 and -0.0 compare equal and both truncate to 0, which keeps hashes consistent with
        /// Equals.
        /// </summary>
        public override int GetHashCode()
        {
            return (((int) this.x) ^ ((int) this.y));
        }

        public override bool Equals(object obj)
        {
            if (!(obj is VectorF))
            {
                return false;
            }
            return this.Equals((VectorF) obj);
        }

        public bool Equals(VectorF other)
        {
            // Float == makes a vector with a NaN coordinate unequal even to itself.
            return ((this.x == other.x) && (this.y == other.y));
        }

        public static bool operator ==(VectorF vector1, VectorF vector2)
        {
            return vector1.Equals(vector2);
        }

        public static bool operator !=(VectorF vector1, VectorF vector2)
        {
            return !vector1.Equals(vector2);
        }
    }
}
