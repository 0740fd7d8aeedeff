/*
 * Holds the result of hit-testing a cube control: the area that was hit, the header box, the
 * column and row headers, and the bounding Rect. Equality and hashing use only the area and the
 * Rect, so two results with different headers still compare equal. The == and != operators go
 * through the same comparison.
 */
using System;
using System.Windows;

namespace ReflexClient.Controles.Cube
{
    public class vswCubeHitTestInfo : IEquatable<vswCubeHitTestInfo>
    {
        Common.eCubeArea cubeAreaValue;
        vswCubeHeaderBox vswCubeHeaderBoxValue;
        vswCubeHeader cubeColumnHeader;
        vswCubeHeader cubeRowHeader;
        Rect rectValue;

        /// <summary>
        /// Starts as a miss, with area None, no headers and an empty Rect.
        /// </summary>
        public vswCubeHitTestInfo()
        {
            cubeAreaValue = Common.eCubeArea.None;
            vswCubeHeaderBoxValue = null;
            cubeColumnHeader = null;
            cubeRowHeader = null;
            rectValue = Rect.Empty;
        }

        public Common.eCubeArea Area
        {
            get { return cubeAreaValue; }
            set { cubeAreaValue = value; }
        }

        public vswCubeHeaderBox HeaderBox
        {
            get { return vswCubeHeaderBoxValue; }
            set { vswCubeHeaderBoxValue = value; }
        }

        public vswCubeHeader ColumnHeader
        {
            get { return cubeColumnHeader; }
            set { cubeColumnHeader = value; }
        }

        public vswCubeHeader RowHeader
        {
            get { return cubeRowHeader; }
            set { cubeRowHeader = value; }
        }

        public Rect Rect
        {
            get { return rectValue; }
            set { rectValue = value; }
        }

        /// <summary>
        /// The runtime types must match exactly, so a subclass instance never equals a base
        /// instance; otherwise the typed overload decides.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj == null) return false;
            if (ReferenceEquals(this, obj)) return true;
            if (obj.GetType() != this.GetType()) return false;
            return Equals((vswCubeHitTestInfo)obj);
        }

        public bool Equals(vswCubeHitTestInfo other)
        {
            if (other == null) return false;
            if (ReferenceEquals(this, other)) return true;
            // Two distinct instances with area None are never equal, even with matching Rects.
            // Otherwise an equal area and an equal Rect are enough, and the headers are ignored.
            if (this.cubeAreaValue == Common.eCubeArea.None || this.cubeAreaValue != other.Area) return false;
            return rectValue.Equals(other.Rect);
        }

        /// <summary>
        /// Combines only the area and the Rect, the same fields Equals compares, so equal results
        /// get equal hashes.
        /// </summary>
        public override int GetHashCode()
        {
            unchecked
            {
                int hashCode = 1580150375;
                hashCode = hashCode * -1521134295 + cubeAreaValue.GetHashCode();
                hashCode = hashCode * -1521134295 + rectValue.GetHashCode();
                return hashCode;
            }
        }


        /// <summary>
        /// object.Equals treats two nulls as equal and one null as unequal before it calls the
        /// virtual Equals.
        /// </summary>
        public static bool operator ==(vswCubeHitTestInfo left, vswCubeHitTestInfo right)
        {
            return object.Equals(left, right);
        }

        public static bool operator !=(vswCubeHitTestInfo left, vswCubeHitTestInfo right)
        {
            return !object.Equals(left, right);
        }
    }
}
