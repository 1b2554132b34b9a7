/*
 * Mutable pair of integer coordinates whose equality compares both coordinates exactly; ==, != and
 * the object Equals overload all route through the typed Equals, and the hash mixes both
 * coordinates.
 */
namespace TorvoZo.Common
{
    using System;
    using System.Runtime.InteropServices;

    [StructLayout(LayoutKind.Sequential)]
    public struct Vector : IEquatable<Vector>
    {
        private int x;
        private int y;

        public Vector(int x, int y)
        {
            this.x = x;
            this.y = y;
        }

        /// <summary>
        /// Copies both coordinates of the given vector into the new one.
        /// </summary>
        public Vector(Vector v1)
        {
            this.x = v1.X;
            this.y = v1.Y;
        }

        public int X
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
        public int Y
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
        /// XOR of the coordinates: equal vectors always hash alike, but (1, 2) and (2, 1) both give
        /// 3, and any (n, n) gives 0.
        /// </summary>
        public override int GetHashCode()
        {
            return (this.x ^ this.y);
        }

        public override bool Equals(object obj)
        {
            if (!(obj is Vector))
            {
                return false;
            }
            return this.Equals((Vector) obj);
        }

        public bool Equals(Vector other)
        {
            return ((this.x == other.x) && (this.y == other.y));
        }

        public static bool operator ==(Vector vector1, Vector vector2)
        {
            return vector1.Equals(vector2);
        }

        public static bool operator !=(Vector vector1, Vector vector2)
        {
            return !vector1.Equals(vector2);
        }
    }
}
