namespace DockingSuite
{
    /// <summary>
    /// The ColorUtil class lets us convert between colors in the 
    /// standard RGB space and the HSL space.
    /// </summary>
    class ColorUtil
    {
        public ColorUtil() { }

        /// <summary>
        /// Converts a colour from HSL space to RGB space.
        /// </summary>
        /// <param name="hsl">The colour in HSL space.</param>
        /// <returns>The same colour in RGB space.</returns>
        public static System.Drawing.Color HSL_to_RGB(HSL hsl)
        {
            double r = hsl.L, g = hsl.L, b = hsl.L;

            if (hsl.S != 0)
            {
                double q = (hsl.L < 0.5) ? hsl.L * (1 + hsl.S) : hsl.L + hsl.S - hsl.L * hsl.S;
                double p = 2 * hsl.L - q;
                r = HueToChannel(p, q, hsl.H + 1.0 / 3);
                g = HueToChannel(p, q, hsl.H);
                b = HueToChannel(p, q, hsl.H - 1.0 / 3);
            }
            return System.Drawing.Color.FromArgb((int)System.Math.Round(r * 255),
                (int)System.Math.Round(g * 255), (int)System.Math.Round(b * 255));
        }

        private static double HueToChannel(double p, double q, double t)
        {
            if (t < 0) t += 1;
            if (t > 1) t -= 1;
            if (t < 1.0 / 6) return p + (q - p) * 6 * t;
            if (t < 1.0 / 2) return q;
            if (t < 2.0 / 3) return p + (q - p) * (2.0 / 3 - t) * 6;
            return p;
        }

        /// <summary>
        /// The HSL class holds the information related to a color
        /// in that space.
        /// </summary>
        public class HSL
        {
            // Data members:
            private double _h;  // The hue angle (0-1 = 0-360 degrees)
            private double _s;  // The saturation value (0-1)
            private double _l;  // The lightness value (0-1)
            
            public HSL()
            {
                _h = 0;
                _s = 0;
                _l = 0;
            }

            /// <summary>
            /// The Hue component of the HSL color space.  The values are
            /// between 0 and 1, and represent the angle of rotation around
            /// the center lightness axis of the HSL solid.
            /// Expected range: [0, 1]
            /// </summary>
            public double H
            {
                get { return _h; }
                set
                {
                    _h = value;
                    _h = (_h > 1 ? 1 : (_h < 0 ? 0 : _h));
                }
            }

            /// <summary>
            /// The Saturation component of the HSL color space.  The values are
            /// between 0 and 1 represent the distance from the center lightness
            /// axis to the side of the HSL solid.
            /// Expected range: [0, 1]
            /// </summary>
            public double S
            {
                get { return _s; }
                set
                {
                    _s = value;
                    _s = (_s > 1 ? 1 : (_s < 0 ? 0 : _s));
                }
            }

            /// <summary>
            /// The Lightness component of the HSL color space.  This value
            /// represents how close the (Hue,Saturation) pair falls to the white or
            /// black end of the lightness spectrum.
            /// Expected range: [0, 1]
            /// </summary>
            public double L
            {
                get { return _l; }
                set
                {
                    _l = value;
                    _l = (_l > 1 ? 1 : (_l < 0 ? 0 : _l));
                }
            }
        }
    }
}
