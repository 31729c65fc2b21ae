/*
 * Supplies the vector outlines for seating-chart items as lists of path-markup strings, one list
 * per kind of item. StencilFromKey maps a string key to the matching static builder. Each builder
 * allocates a fresh list, adds one or more literal path strings and returns it. When a builder's
 * body throws, or a key matches no case, the list returned holds the missingStencil path instead,
 * and any thrown exception is reported through App Center's Crashes.TrackError. The class holds no
 * mutable state, so the order of calls never matters and callers may change the lists they get
 * back.
 */
using System;
using System.Collections.Generic;
using Microsoft.AppCenter.Crashes;

namespace LanviVel.SeatingChart
{
	/// <summary>
	/// Every member is static and the only field is a constant, so nothing here depends on an
	/// instance. Callers either name a builder directly or pass its name as a key to
	/// StencilFromKey.
	/// </summary>
	public class Stencils
	{
        /// <summary>
        /// Fallback outline used wherever a stencil cannot be produced. It starts with a move to
        /// 512,256 and then uses lowercase relative commands, so each pair of numbers is an offset
        /// from the previous point rather than a position. Editing one value shifts everything
        /// drawn after it in the same subpath.
        /// </summary>
        private const string missingStencil = @"m512 256c0 68.38-26.629 132.667-74.98 181.02-48.353 48.351-112.64 74.98-181.02 74.98-47.869 0-93.723-13.066-133.518-37.482l29.35-29.35c30.91 17.088 66.42 26.832 104.168 26.832 119.103 0 216-96.897 216-216 0-37.748-9.744-73.258-26.833-104.167l29.351-29.35c24.416 39.794 37.482 85.648 37.482 133.517zm-482.858 255.142-28.284-28.284 60.528-60.528c-39.719-46.325-61.386-104.661-61.386-166.33 0-68.38 26.629-132.667 74.98-181.02 48.353-48.351 112.64-74.98 181.02-74.98 61.669 0 120.005 21.667 166.33 61.386l60.528-60.528 28.284 28.284zm60.711-117.28 304.009-304.009c-37.431-31.114-85.497-49.853-137.862-49.853-119.103 0-216 96.897-216 216 0 52.365 18.738 100.431 49.853 137.862z";

        /// <summary>
        /// Returns one string holding two closed subpaths: an outer rounded rectangle spanning x
        /// 210 to 470.083 and y 209.479 to 384.229 (260.083 by 174.75), and an inner one from
        /// 233.582 to 447.855 by 232.38 to 363.956. The second path lies inside the first, leaving
        /// a band about 20 to 24 units wide between them.
        /// </summary>
        public static List<string> FullBarHorizontal()
        {
            // Created outside the try, so a failure here is not handled in this method and reaches
            // the caller, or StencilFromKey's handler when called through it. A new list is made
            // on every call, so a caller that appends or removes entries never alters what the
            // next call returns.
            List<string> newList = new List<string>();

            try
            {
                // Uppercase commands take absolute coordinates. Each corner is a cubic curve. For
                // example, the curve from 470.083,217.703 to 461.217,209.479 rounds the top-right
                // corner over about 8.9 units across and 8.2 units down.
                newList.Add(@"M 470.083,217.703L 470.083,376.006C 470.083,380.548 466.113,384.229 461.217,384.229L 218.867,384.229C 213.97,384.229 210,380.548 210,376.006L 210,217.703C 210,213.161 213.97,209.479 218.867,209.479L 461.217,209.479C 466.113,209.479 470.083,213.161 470.083,217.703 Z M 447.855,240.603L 447.855,355.733C 447.855,360.274 443.886,363.956 438.989,363.956L 242.449,363.956C 237.552,363.956 233.582,360.274 233.582,355.733L 233.582,240.603C 233.582,236.061 237.552,232.38 242.449,232.38L 438.989,232.38C 443.886,232.38 447.855,236.061 447.855,240.603 Z ");
                // The list goes back to the caller as is; the class keeps no reference to it.
                return newList;
            } catch (Exception e)
            {
                // Reports the exception without rethrowing, so the caller still receives a list to
                // draw rather than an exception.
                Crashes.TrackError(e);
                // Whatever was added before the throw stays in the list ahead of the fallback.
                // With a single Add, the list here holds only the fallback.
                newList.Add(missingStencil);
                return newList;
            }
        }

        /// <summary>
        /// Same frame as FullBarHorizontal turned a quarter turn. The outer edge runs x 16.5001 to
        /// 191.25 and y 12.0002 to 272.083, which is 174.75 by 260.083, the horizontal bar's size
        /// with width and height swapped.
        /// </summary>
        public static List<string> FullBarVertical()
        {
            List<string> newList = new List<string>();

            try
            {
                // The inner subpath spans x 39.4002 to 170.977 and y 34.228 to 248.501. Like the
                // outer one, it ends with Z, so both outlines are closed.
                newList.Add(@"M 24.7236,12.0002L 183.026,12.0002C 187.568,12.0002 191.25,15.9699 191.25,20.8667L 191.25,263.217C 191.25,268.114 187.568,272.083 183.026,272.083L 24.7236,272.083C 20.1819,272.083 16.5001,268.114 16.5001,263.217L 16.5001,20.8667C 16.5001,15.9699 20.1819,12.0002 24.7236,12.0002 Z M 47.6238,34.228L 162.753,34.228C 167.295,34.228 170.977,38.1976 170.977,43.0944L 170.977,239.635C 170.977,244.531 167.295,248.501 162.753,248.501L 47.6238,248.501C 43.0821,248.501 39.4002,244.531 39.4002,239.635L 39.4002,43.0944C 39.4002,38.1976 43.0821,34.228 47.6238,34.228 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

        /// <summary>
        /// The outer outline spans x 4.45847 to 264.542 and y 2.29166 to 177.042. That is 260.083
        /// by 174.75, the same size as FullBarHorizontal, placed near the origin.
        /// </summary>
        public static List<string> HalfBarUp()
        {
            List<string> newList = new List<string>();

            try
            {
                // Neither subpath ends with Z. Each starts partway down its right edge (264.542,85
                // and 242.314,84.9999), goes all the way round, and ends with an explicit line
                // back to that point. The next M follows straight after, with no space. Under the
                // path standard, an unclosed subpath gets line caps at its start point instead of
                // a corner join when it is stroked.
                newList.Add(@"M 264.542,85L 264.542,168.818C 264.542,173.36 260.572,177.042 255.675,177.042L 13.3249,177.042C 8.42813,177.042 4.45847,173.36 4.45847,168.818L 4.45847,10.5152C 4.45847,5.97345 8.42813,2.29166 13.3249,2.29166L 255.675,2.29166C 260.572,2.29166 264.542,5.97345 264.542,10.5152L 264.542,85M 242.314,84.9999L 242.314,148.545C 242.314,153.086 238.344,156.768 233.447,156.768L 36.9071,156.768C 32.0103,156.768 28.0406,153.086 28.0406,148.545L 28.0406,33.4153C 28.0406,28.8736 32.0103,25.1918 36.9071,25.1918L 233.447,25.1918C 238.344,25.1918 242.314,28.8736 242.314,33.4153L 242.314,84.9999");
                return newList;
            }
            catch (Exception e)
            {
                // Same handling as the other builders: the error is reported, the fallback is
                // appended, and a list comes back.
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

        /// <summary>
        /// The outer outline spans x 5.12512 to 265.208 and y -88.0416 to 86.7082. That is again
        /// 260.083 by 174.75, here straddling y = 0, so part of it has negative coordinates.
        /// </summary>
        public static List<string> HalfBarDown()
        {
            List<string> newList = new List<string>();

            try
            {
                // Both subpaths start on the left edge, at 5.12512,3.99982 and 27.3529,3.99994.
                // They go round and return there with a line rather than Z, like the subpaths in
                // HalfBarUp.
                newList.Add(@"M 5.12512,3.99982L 5.12512,-79.8181C 5.12512,-84.3598 9.09479,-88.0416 13.9916,-88.0416L 256.342,-88.0416C 261.239,-88.0416 265.208,-84.3598 265.208,-79.8181L 265.208,78.4847C 265.208,83.0264 261.239,86.7082 256.342,86.7082L 13.9916,86.7082C 9.09479,86.7082 5.12512,83.0264 5.12512,78.4847L 5.12512,3.99982M 27.3529,3.99994L 27.3529,-59.5448C 27.3529,-64.0866 31.3225,-67.7684 36.2193,-67.7684L 232.76,-67.7684C 237.656,-67.7684 241.626,-64.0866 241.626,-59.5448L 241.626,55.5845C 241.626,60.1262 237.656,63.808 232.76,63.808L 36.2193,63.808C 31.3225,63.808 27.3529,60.1262 27.3529,55.5845L 27.3529,3.99994");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

        /// <summary>
        /// Two rounded rectangles. The narrow one spans x 778 to 809 and y 16.1876 to 79.9373,
        /// which is 31 by 63.75. The wide one spans x 762.5 to 823.5 and y 28.8124 to 83.8124,
        /// which is 61 by 55. The wide box reaches lower, to 83.8124, while the narrow one reaches
        /// higher, to 16.1876.
        /// </summary>
        public static List<string> BarStoolUp()
        {
            List<string> newList = new List<string>();

            try
            {
                // The corner curves use control handles 2.761 from the ends of each 5-unit corner
                // (5 × 0.5523). This is the usual cubic approximation of a quarter circle, here
                // with radius 5, and the same radius recurs in several stencils below.
                newList.Add(@"M 778,74.9373L 778,21.1875C 778,18.4261 780.239,16.1876 783,16.1876L 804,16.1876C 806.761,16.1876 809,18.4261 809,21.1875L 809,74.9373C 809,77.6987 806.761,79.9373 804,79.9373L 783,79.9373C 780.239,79.9373 778,77.6987 778,74.9373 Z ");
                // The entries are separate strings, so a consumer gets two outlines in list order:
                // narrow box first, wide box second.
                newList.Add(@"M 762.5,78.8124L 762.5,33.8125C 762.5,31.051 764.739,28.8124 767.5,28.8124L 818.5,28.8124C 821.261,28.8124 823.5,31.051 823.5,33.8125L 823.5,78.8124C 823.5,81.5739 821.261,83.8124 818.5,83.8124L 767.5,83.8124C 764.739,83.8124 762.5,81.5739 762.5,78.8124 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                // If the second Add were the one to throw, the list would end up with the first
                // outline followed by the fallback, two entries in all.
                newList.Add(missingStencil);
                return newList;
            }
        }

        /// <summary>
        /// A circle centred at 360.583,89 with radius 72.5 (433.083 − 360.583). It is built from
        /// four cubic quarter arcs whose handles are 40.041 long, which is 72.5 × 0.5523.
        /// </summary>
        public static List<string> RoundTableBar()
        {
            List<string> newList = new List<string>();

            try
            {
                // The circle starts and ends at its top point, 360.583,16.5, and is closed with Z.
                newList.Add(@"M 360.583,16.5C 400.624,16.5 433.083,48.9595 433.083,89.0001C 433.083,129.041 400.624,161.5 360.583,161.5C 320.543,161.5 288.083,129.041 288.083,89.0001C 288.083,48.9595 320.543,16.5 360.583,16.5 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

        /// <summary>
        /// Mirror image of BarStoolUp top to bottom. The narrow box spans x 605 to 636 and y
        /// 18.0627 to 81.8124 (31 by 63.75). The wide box spans x 590.5 to 651.5 and y 14.1875 to
        /// 69.1875 (61 by 55). Here the wide box sits toward the top.
        /// </summary>
        public static List<string> BarStoolDown()
        {
            List<string> newList = new List<string>();

            try
            {
                // The narrow box is listed first, the same order as in BarStoolUp, so code that
                // treats entries by position sees the same order for every orientation.
                newList.Add(@"M 636,23.0627L 636,76.8123C 636,79.5737 633.761,81.8124 631,81.8124L 610,81.8124C 607.238,81.8124 605,79.5737 605,76.8123L 605,23.0627C 605,20.3013 607.238,18.0627 610,18.0627L 631,18.0627C 633.761,18.0627 636,20.3013 636,23.0627 Z ");
                newList.Add(@"M 651.5,19.1875L 651.5,64.1875C 651.5,66.949 649.261,69.1875 646.5,69.1875L 595.5,69.1875C 592.739,69.1875 590.5,66.949 590.5,64.1875L 590.5,19.1875C 590.5,16.4261 592.739,14.1875 595.5,14.1875L 646.5,14.1875C 649.261,14.1875 651.5,16.4261 651.5,19.1875 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

        /// <summary>
        /// The same pair of boxes turned sideways. The narrow box spans x 670.188 to 733.937 and y
        /// 29 to 59.9999 (63.75 by 31). The wide box spans x 682.813 to 737.813 and y 14.5 to 75.5
        /// (55 by 61), reaching further right.
        /// </summary>
        public static List<string> BarStoolLeft()
        {
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 728.937,59.9999L 675.188,59.9999C 672.426,59.9999 670.188,57.7613 670.188,54.9999L 670.188,34C 670.188,31.2385 672.426,29 675.188,29L 728.937,29C 731.699,29 733.937,31.2385 733.937,34L 733.937,54.9999C 733.937,57.7613 731.699,59.9999 728.937,59.9999 Z ");
                newList.Add(@"M 732.813,75.5L 687.813,75.5C 685.051,75.5 682.813,73.2615 682.813,70.5L 682.813,19.5C 682.813,16.7386 685.051,14.5 687.813,14.5L 732.813,14.5C 735.574,14.5 737.813,16.7386 737.813,19.5L 737.813,70.5C 737.813,73.2615 735.574,75.5 732.813,75.5 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

        /// <summary>
        /// Mirror image of BarStoolLeft. The narrow box spans x 502.063 to 565.812 and y 33.0002 to
        /// 64.0002 (63.75 by 31). The wide box spans x 498.188 to 553.188 and y 17.5001 to 78.5001
        /// (55 by 61), reaching further left.
        /// </summary>
        public static List<string> BarStoolRight()
        {
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 507.063,33.0002L 560.812,33.0002C 563.574,33.0002 565.812,35.2388 565.812,38.0002L 565.812,59.0002C 565.812,61.7615 563.574,64.0002 560.812,64.0002L 507.063,64.0002C 504.301,64.0002 502.063,61.7615 502.063,59.0002L 502.063,38.0002C 502.063,35.2388 504.301,33.0002 507.063,33.0002 Z ");
                newList.Add(@"M 503.188,17.5001L 548.188,17.5001C 550.949,17.5001 553.188,19.7386 553.188,22.5001L 553.188,73.5001C 553.188,76.2615 550.949,78.5001 548.188,78.5001L 503.188,78.5001C 500.426,78.5001 498.188,76.2615 498.188,73.5001L 498.188,22.5001C 498.188,19.7386 500.426,17.5001 503.188,17.5001 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

        /// <summary>
        /// The same two-box stool rotated so that its edges run at an angle. The corners are still
        /// 5-unit arcs. For example, the corner from 921.839,66.6531 to 921.553,73.7183 has a chord
        /// of about 7.07, which is 5 × √2, the chord of a quarter circle of radius 5.
        /// </summary>
        public static List<string> BarStoolDownRight()
        {
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 885.401,27.1401L 921.839,66.6531C 923.711,68.683 923.583,71.8463 921.553,73.7183L 906.116,87.9548C 904.086,89.8268 900.923,89.6987 899.051,87.6687L 862.612,48.1558C 860.74,46.1257 860.868,42.9625 862.898,41.0904L 878.336,26.8541C 880.366,24.982 883.529,25.1101 885.401,27.1401 Z ");
                newList.Add(@"M 894.168,13.7829L 924.675,46.8637C 926.547,48.8937 926.419,52.0569 924.389,53.929L 886.897,88.5032C 884.867,90.3752 881.704,90.2472 879.832,88.2172L 849.325,55.1363C 847.453,53.1064 847.581,49.9431 849.611,48.071L 887.103,13.4968C 889.133,11.6248 892.296,11.7529 894.168,13.7829 Z ");
                return newList;
            }
            catch (Exception e)
            {
                // Reports and falls back like the axis-aligned stools. The fallback's coordinates
                // are not rotated or moved to match this stencil's position.
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

        /// <summary>
        /// Another rotated pair of boxes. The corner from 723.892,177.664 to 716.92,178.845 again
        /// has a chord of about 7.07, so the boxes keep radius-5 corners.
        /// </summary>
        public static List<string> BarStoolDownLeft()
        {
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 755.013,133.84L 723.892,177.664C 722.293,179.915 719.172,180.444 716.92,178.845L 699.799,166.686C 697.547,165.087 697.018,161.966 698.617,159.715L 729.739,115.891C 731.337,113.64 734.459,113.111 736.71,114.71L 753.832,126.869C 756.083,128.468 756.612,131.589 755.013,133.84 Z ");
                newList.Add(@"M 769.895,139.656L 743.84,176.345C 742.241,178.597 739.119,179.126 736.868,177.527L 695.287,147.997C 693.035,146.399 692.506,143.277 694.105,141.026L 720.16,104.336C 721.759,102.085 724.88,101.556 727.132,103.155L 768.713,132.684C 770.965,134.283 771.494,137.404 769.895,139.656 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

        /// <summary>
        /// A rotated pair of boxes whose first outline runs from 601.986,147.16 toward
        /// 633.108,103.336, up and to the right.
        /// </summary>
        public static List<string> BarStoolUpRight()
        {
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 601.986,147.16L 633.108,103.336C 634.707,101.085 637.828,100.556 640.079,102.155L 657.201,114.314C 659.453,115.913 659.982,119.034 658.383,121.285L 627.261,165.109C 625.662,167.36 622.541,167.889 620.29,166.29L 603.168,154.131C 600.917,152.532 600.388,149.411 601.986,147.16 Z ");
                newList.Add(@"M 587.105,141.344L 613.16,104.655C 614.759,102.404 617.88,101.874 620.132,103.473L 661.713,133.003C 663.965,134.602 664.494,137.723 662.895,139.974L 636.84,176.664C 635.241,178.915 632.12,179.444 629.868,177.845L 588.287,148.316C 586.035,146.717 585.506,143.596 587.105,141.344 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

        /// <summary>
        /// A rotated pair of boxes whose first outline runs from 531.599,166.86 toward
        /// 495.161,127.347, up and to the left.
        /// </summary>
        public static List<string> BarStoolUpLeft()
        {
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 531.599,166.86L 495.161,127.347C 493.289,125.317 493.417,122.154 495.447,120.282L 510.885,106.046C 512.915,104.174 516.078,104.302 517.95,106.332L 554.388,145.845C 556.26,147.875 556.132,151.038 554.102,152.91L 538.665,167.146C 536.635,169.018 533.471,168.89 531.599,166.86 Z ");
                newList.Add(@"M 522.832,180.217L 492.325,147.136C 490.453,145.106 490.581,141.943 492.611,140.071L 530.103,105.497C 532.133,103.625 535.296,103.753 537.168,105.783L 567.675,138.864C 569.547,140.894 569.419,144.057 567.389,145.929L 529.897,180.503C 527.867,182.375 524.704,182.247 522.832,180.217 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

        /// <summary>
        /// Maps a key to its builder. Each case label is spelled exactly like the method it calls,
        /// so adding a stencil takes both a new method and a new case here. Matching is exact and
        /// case-sensitive: "circle" or " Circle" falls to the default.
        /// </summary>
        public static List<string> StencilFromKey(string key)
        {
            try
            {
                // A null key matches no case label in a C# string switch, so it goes to default
                // rather than throwing.
                switch (key)
                {
                    case "AngleLineLeft":
                        return AngleLineLeft();
                    case "AngleLineRight":
                        return AngleLineRight();
                    case "AngleWallTopLeft":
                        return AngleWallTopLeft();
                    case "AngleWallTopLeftRounded":
                        return AngleWallTopLeftRounded();
                    case "AngleWallTopRight":
                        return AngleWallTopRight();
                    case "AngleWallTopRightRounded":
                        return AngleWallTopRightRounded();
                    case "BarStoolDown":
                        return BarStoolDown();
                    case "BarStoolDownLeft":
                        return BarStoolDownLeft();
                    case "BarStoolDownRight":
                        return BarStoolDownRight();
                    case "BarStoolLeft":
                        return BarStoolLeft();
                    case "BarStoolRight":
                        return BarStoolRight();
                    case "BarStoolUp":
                        return BarStoolUp();
                    case "BarStoolUpLeft":
                        return BarStoolUpLeft();
                    case "BarStoolUpRight":
                        return BarStoolUpRight();
                    case "Circle":
                        return Circle();
                    case "DeuceHorizontal":
                        return DeuceHorizontal();
                    case "DeuceVertical":
                        return DeuceVertical();
                    case "FullBarHorizontal":
                        return FullBarHorizontal();
                    case "FullBarVertical":
                        return FullBarVertical();
                    case "HalfBarDown":
                        return HalfBarDown();
                    case "HalfBarUp":
                        return HalfBarUp();
                    case "HorizontalLine":
                        return HorizontalLine();
                    case "HorizontalRectangle":
                        return HorizontalRectangle();
                    case "HorizontalRectangleRounded":
                        return HorizontalRectangleRounded();
                    case "HorizontalWall":
                        return HorizontalWall();
                    case "HorizontalWallRounded":
                        return HorizontalWallRounded();
                    case "PoolTable":
                        return PoolTable();
                    case "RoundTable4":
                        return RoundTable4();
                    case "RoundTable8":
                        return RoundTable8();
                    case "RoundTableBar":
                        return RoundTableBar();
                    case "RoundTableDiagonal4":
                        return RoundTableDiagonal4();
                    case "RoundTableDiagonalTopLeft2":
                        return RoundTableDiagonalTopLeft2();
                    case "RoundTableDiagonalTopRight2":
                        return RoundTableDiagonalTopRight2();
                    case "RoundTableHorizontal2":
                        return RoundTableHorizontal2();
                    case "RoundTableVertical2":
                        return RoundTableVertical2();
                    case "Square":
                        return Square();
                    case "SquareRounded":
                        return SquareRounded();
                    case "SquareTable2DiagonalTopLeft":
                        return SquareTable2DiagonalTopLeft();
                    case "SquareTable2DiagonalTopRight":
                        return SquareTable2DiagonalTopRight();
                    case "SquareTable2Horizontal":
                        return SquareTable2Horizontal();
                    case "SquareTable2Vertical":
                        return SquareTable2Vertical();
                    case "SquareTable4":
                        return SquareTable4();
                    case "SquareTable4Diagonal":
                        return SquareTable4Diagonal();
                    case "SquareTable8":
                        return SquareTable8();
                    case "SquareTable8Diagonal":
                        return SquareTable8Diagonal();
                    case "VerticalLine":
                        return VerticalLine();
                    case "VerticalRectangle":
                        return VerticalRectangle();
                    case "VerticalRectangleRounded":
                        return VerticalRectangleRounded();
                    case "VerticalWall":
                        return VerticalWall();
                    case "VerticalWallRounded":
                        return VerticalWallRounded();
                    // An unknown key returns the fallback without reporting anything, unlike a
                    // thrown exception. A misspelt key therefore shows up only in the drawing.
                    default:
                        return new List<string>() { missingStencil };
                }
            } catch(Exception ex)
            {
                Crashes.TrackError(ex);
                return new List<string>() { missingStencil };
            }
		}

		/// <summary>
		/// A single entry holding one long path made of several subpaths. Unlike most stencils
		/// here, it is written almost entirely with lowercase relative commands and shortcut forms.
		/// </summary>
		public static List<string> PoolTable()
		{
            List<string> newList = new List<string>();

            try
            {
                // In the path syntax, h and v move along one axis only, and s reflects the
                // previous curve's second control point to get its first one. Reordering or
                // deleting a segment therefore changes the shape of the segments after it, not
                // just the one removed.
                newList.Add(@"m486.777344 443.648438-170.457032-165.976563 125.183594-208.625c4.25-7.078125 6.496094-15.191406 6.496094-23.453125 0-25.136719-20.457031-45.59375-45.585938-45.59375h-356.828124c-25.128907 0-45.585938 20.457031-45.585938 45.59375 0 8.261719 2.246094 16.375 6.496094 23.445312l175.6875 292.824219c8.199218 13.65625 23.175781 22.136719 39.097656 22.136719h5.4375c15.921875 0 30.898438-8.480469 39.097656-22.136719l21.429688-35.71875 156.402344 160.625c5.695312 5.871094 13.664062 9.230469 21.855468 9.230469 16.816406 0 30.496094-13.679688 30.496094-30.503906 0-8.183594-3.359375-16.152344-9.222656-21.847656zm-268.335938-261.28125c3.621094-6.863282 5.558594-14.464844 5.558594-22.367188 0-13.382812-5.519531-25.496094-14.382812-34.207031 4.542968 1.429687 9.375 2.207031 14.382812 2.207031s9.839844-.777344 14.382812-2.207031c-8.863281 8.710937-14.382812 20.824219-14.382812 34.207031 0 26.472656 21.527344 48 48 48s48-21.527344 48-48c0-13.382812-5.519531-25.496094-14.382812-34.207031 4.542968 1.429687 9.375 2.207031 14.382812 2.207031 26.472656 0 48-21.527344 48-48 0-12.304688-4.6875-23.496094-12.320312-32h42.472656l-117.160156 195.273438zm-66.441406-5.304688c0 1.488281.167969 2.953125.425781 4.386719-5.1875-5.679688-8.425781-13.167969-8.425781-21.449219 0-17.648438 14.351562-32 32-32s32 14.351562 32 32c0 3.617188-.632812 7.128906-1.785156 10.464844l-11.664063-11.351563c-4.710937-4.59375-10.917969-7.113281-17.488281-7.113281-13.824219 0-25.0625 11.246094-25.0625 25.0625zm152-17.0625c0 17.648438-14.351562 32-32 32s-32-14.351562-32-32 14.351562-32 32-32 32 14.351562 32 32zm48-80c0 17.648438-14.351562 32-32 32s-32-14.351562-32-32 14.351562-32 32-32 32 14.351562 32 32zm-65.617188 34.207031c-4.542968-1.429687-9.375-2.207031-14.382812-2.207031s-9.839844.777344-14.382812 2.207031c8.863281-8.710937 14.382812-20.824219 14.382812-34.207031 0-12.304688-4.6875-23.496094-12.320312-32h24.648437c-7.640625 8.503906-12.328125 19.695312-12.328125 32 0 13.382812 5.519531 25.496094 14.382812 34.207031zm-30.382812-34.207031c0 17.648438-14.351562 32-32 32s-32-14.351562-32-32 14.351562-32 32-32 32 14.351562 32 32zm-65.617188 34.207031c-4.542968-1.429687-9.375-2.207031-14.382812-2.207031s-9.839844.777344-14.382812 2.207031c8.863281-8.710937 14.382812-20.824219 14.382812-34.207031 0-12.304688-4.6875-23.496094-12.320312-32h24.648437c-7.640625 8.503906-12.328125 19.695312-12.328125 32 0 13.382812 5.519531 25.496094 14.382812 34.207031zm-30.382812-34.207031c0 17.648438-14.351562 32-32 32s-32-14.351562-32-32 14.351562-32 32-32 32 14.351562 32 32zm-32 48c5.007812 0 9.839844-.777344 14.382812-2.207031-8.863281 8.710937-14.382812 20.824219-14.382812 34.207031 0 25.121094 19.398438 45.753906 44 47.800781l9.574219 9.832031c-3.628907 6.855469-5.574219 14.464844-5.574219 22.367188 0 26.472656 21.527344 48 48 48 7.449219 0 14.679688-1.71875 21.246094-4.976562l7.363281 7.5625-27.25 45.414062h-2.710937l-172.808594-288h42.480468c-7.632812 8.503906-12.320312 19.695312-12.320312 32 0 26.472656 21.527344 48 48 48zm65.601562 101.984375 39.589844 40.65625c-2.960937.886719-6.046875 1.359375-9.191406 1.359375-17.648438 0-32-14.351562-32-32 0-3.449219.550781-6.816406 1.601562-10.015625zm-23.035156-46.59375c-1.65625-1.703125-2.566406-3.949219-2.566406-6.328125 0-5 4.0625-9.0625 9.0625-9.0625 2.378906 0 4.625.910156 6.328125 2.566406l208.105469 202.632813-18.296875 18.289062zm232.386719 200.96875 12.855469 12.519531-18.9375 18.929688-12.519532-12.855469zm-150.855469-30.726563c-5.320312 8.863282-15.042968 14.367188-25.378906 14.367188h-5.4375c-10.335938 0-20.058594-5.503906-25.378906-14.367188l-175.6875-292.824218c-2.75-4.59375-4.214844-9.855469-4.214844-15.214844 0-16.320312 13.273438-29.59375 29.585938-29.59375h356.828124c16.3125 0 29.585938 13.273438 29.585938 29.59375 0 5.359375-1.464844 10.621094-4.214844 15.214844l-123.242187 205.398437-11.765625-11.464843 121.277344-202.148438c1.273437-2.105469 1.945312-4.539062 1.945312-7.007812 0-7.488282-6.097656-13.585938-13.585938-13.585938h-356.828124c-7.488282 0-13.585938 6.097656-13.585938 13.585938 0 2.460937.664062 4.878906 1.9375 7l175.695312 292.820312c2.457032 4.074219 6.910157 6.59375 11.648438 6.59375h5.4375c4.730469 0 9.183594-2.511719 11.65625-6.59375l25.777344-42.964844 11.542968 11.855469zm213.40625 126.367188c-3.886718 0-7.679687-1.601562-10.390625-4.382812l-47.074219-48.34375 19.242188-19.234376 48.34375 47.074219c2.773438 2.710938 4.375 6.496094 4.375 10.382813 0 8-6.503906 14.503906-14.496094 14.503906zm0 0");
                return newList;
            }
            catch (Exception e)
            {
                // The exception is reported and the fallback appended. Nothing else is attempted,
                // so a failure here yields the fallback alone.
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A rotated rounded bar, followed by a circle. Opposite points 134.045,113.374 and
		/// 33.8249,192.997 are 128 apart, which gives radius 64 around a centre near 83.93,153.19.
		/// </summary>
		public static List<string> RoundTableDiagonalTopLeft2()
		{
            List<string> newList = new List<string>();

            try
            {
                // The bar is listed before the circle. Whether the circle appears above it depends
                // on the order in which the consumer draws the list.
                newList.Add(@"M 51.0688,76.9882L 150.599,202.263C 152.316,204.425 151.956,207.571 149.794,209.288L 123.956,229.816C 121.794,231.534 118.649,231.174 116.931,229.012L 17.4013,103.737C 15.6835,101.575 16.0437,98.4294 18.2058,96.7116L 44.0437,76.1837C 46.2058,74.4659 49.3511,74.8261 51.0688,76.9882 Z ");
                newList.Add(@"M 134.045,113.374C 156.032,141.049 151.422,181.308 123.747,203.295C 96.0718,225.283 55.8123,220.672 33.8249,192.997C 11.8374,165.322 16.4479,125.063 44.1229,103.075C 71.7978,81.088 112.057,85.6986 134.045,113.374 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A rotated bar and a circle. Opposite points 627.258,170.296 and 516.743,105.717 are 128
		/// apart, which gives radius 64 around a centre near 572,138.
		/// </summary>
		public static List<string> RoundTableDiagonalTopRight2()
		{
            List<string> newList = new List<string>();

            try
            {
                // The bar's first corner curve runs from 550.398,217.919 to 543.558,219.713. That
                // chord is about 7.07, so the bar also has radius-5 corners.
                newList.Add(@"M 631.121,79.7754L 550.398,217.919C 549.005,220.303 545.942,221.107 543.558,219.713L 515.066,203.064C 512.682,201.671 511.879,198.609 513.272,196.225L 593.995,58.081C 595.388,55.6967 598.451,54.8933 600.835,56.2866L 629.327,72.9357C 631.711,74.3289 632.515,77.3911 631.121,79.7754 Z ");
                newList.Add(@"M 627.258,170.296C 609.425,200.814 570.229,211.097 539.711,193.264C 509.193,175.431 498.91,136.235 516.743,105.717C 534.576,75.199 573.772,64.9158 604.29,82.7488C 634.807,100.582 645.091,139.778 627.258,170.296 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// Five entries: two diagonal bars, a vertical bar, a horizontal bar and a circle. The
		/// circle is listed last and is centred at 394.667,425.292 with radius 128 (522.667 −
		/// 394.667).
		/// </summary>
		public static List<string> RoundTable8()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 530.369,345.845L 300.25,551.188C 298.189,553.027 295.029,552.847 293.19,550.787L 262.563,516.465C 260.725,514.404 260.904,511.244 262.965,509.405L 493.084,304.061C 495.144,302.223 498.305,302.403 500.143,304.463L 530.77,338.785C 532.609,340.845 532.429,344.006 530.369,345.845 Z ");
                newList.Add(@"M 314.887,292.923L 520.231,523.042C 522.069,525.102 521.889,528.263 519.829,530.102L 485.507,560.729C 483.447,562.567 480.286,562.387 478.447,560.327L 273.103,330.208C 271.265,328.148 271.445,324.987 273.505,323.148L 307.827,292.522C 309.888,290.683 313.048,290.863 314.887,292.923 Z ");
                // The vertical bar spans x 368 to 424 and y 267.958 to 586.375, which is 56 by
                // about 318.4. It extends past the circle at both ends: the circle runs y 297.292
                // to 553.292.
                newList.Add(@"M 424,272.958L 424,581.375C 424,584.136 421.761,586.375 419,586.375L 373,586.375C 370.239,586.375 368,584.136 368,581.375L 368,272.958C 368,270.197 370.239,267.958 373,267.958L 419,267.958C 421.761,267.958 424,270.197 424,272.958 Z ");
                // The horizontal bar spans x 234.667 to 556.667 and y 400.458 to 456.458, which is
                // 322 by 56. Its middle, near x 395.7, lies close to the circle's centre.
                newList.Add(@"M 239.667,400.458L 551.667,400.458C 554.428,400.458 556.667,402.697 556.667,405.458L 556.667,451.458C 556.667,454.22 554.428,456.458 551.667,456.458L 239.667,456.458C 236.905,456.458 234.667,454.22 234.667,451.458L 234.667,405.458C 234.667,402.697 236.905,400.458 239.667,400.458 Z ");
                // The circle's curve handles are 70.692 long, which is 128 × 0.5523, the
                // quarter-circle factor used throughout.
                newList.Add(@"M 394.667,297.292C 465.359,297.292 522.667,354.599 522.667,425.292C 522.667,495.984 465.359,553.292 394.667,553.292C 323.974,553.292 266.667,495.984 266.667,425.292C 266.667,354.599 323.974,297.292 394.667,297.292 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A cross of two bars and a circle. The first bar spans about x 845.5 to 1010.6 and y
		/// 112.8 to 163.2. The second spans about x 902.8 to 953.1 and y 55.5 to 220.5.
		/// </summary>
		public static List<string> RoundTable4()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 1002.63,162.818L 853.628,163.205C 849.209,163.217 845.618,159.645 845.607,155.226L 845.518,121.227C 845.507,116.808 849.079,113.217 853.498,113.206L 1002.5,112.818C 1006.92,112.807 1010.51,116.379 1010.52,120.797L 1010.61,154.797C 1010.62,159.215 1007.05,162.806 1002.63,162.818 Z ");
                newList.Add(@"M 952.78,63.46L 953.095,212.46C 953.104,216.878 949.53,220.467 945.112,220.477L 911.112,220.549C 906.694,220.558 903.105,216.984 903.095,212.566L 902.78,63.5659C 902.771,59.1476 906.345,55.5583 910.763,55.5489L 944.763,55.477C 949.181,55.4677 952.77,59.0418 952.78,63.46 Z ");
                // The circle is only approximately round. Opposite points 882.361,182.604 and
                // 971.907,92.6777 are about 126.9 apart, while 881.391,92.0917 and 972.878,183.19
                // are about 129.1 apart, so its radius is roughly 64 around a centre near 927,138.
                newList.Add(@"M 882.361,182.604C 857.119,157.444 856.665,116.917 881.391,92.0917C 906.116,67.2581 946.64,67.5178 971.907,92.6777C 997.175,117.837 997.603,158.364 972.878,183.19C 948.153,208.023 907.629,207.738 882.361,182.604 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// Two bars crossing at 45° in an X, then a circle. The first bar's short side, from
		/// 820.337,176.917 to 820.342,188.231, changes almost only in y, while its long sides run
		/// diagonally.
		/// </summary>
		public static List<string> RoundTableDiagonal4()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 714.93,71.6063L 820.337,176.917C 823.463,180.04 823.465,185.105 820.342,188.231L 796.312,212.283C 793.189,215.409 788.124,215.411 784.998,212.289L 679.591,106.977C 676.466,103.855 676.463,98.7894 679.586,95.6638L 703.617,71.6114C 706.739,68.4858 711.805,68.4835 714.93,71.6063 Z ");
                newList.Add(@"M 679.695,177.035L 785.057,71.6794C 788.181,68.5554 793.247,68.5555 796.371,71.6797L 820.411,95.7222C 823.536,98.8465 823.535,103.912 820.411,107.036L 715.049,212.391C 711.925,215.515 706.859,215.515 703.735,212.391L 679.694,188.349C 676.57,185.224 676.57,180.159 679.695,177.035 Z ");
                // The circle spans x 686.903 to 813.809 and y 78.3133 to 207.421. That is about
                // 126.9 wide by 129.1 tall, centred near 750.36,142.87.
                newList.Add(@"M 813.809,142.869C 813.791,178.509 785.393,207.426 750.355,207.421C 715.312,207.422 686.903,178.523 686.903,142.865C 686.903,107.207 715.32,78.3086 750.357,78.3133C 785.401,78.312 813.791,107.23 813.809,142.869 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A bar spanning x 316 to 486 and y 116.333 to 159.333 (170 by 43), then a circle centred
		/// at 401.104,138 with radius 64 (465.104 − 401.104).
		/// </summary>
		public static List<string> RoundTableHorizontal2()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 321,116.333L 481,116.333C 483.761,116.333 486,118.572 486,121.333L 486,154.333C 486,157.095 483.761,159.333 481,159.333L 321,159.333C 318.239,159.333 316,157.095 316,154.333L 316,121.333C 316,118.572 318.239,116.333 321,116.333 Z ");
                // The bar's middle is at x 401 and y 137.833, within a fraction of a unit of the
                // circle's centre. The bar's ends stick out 21 units past each side of the circle
                // (337.104 − 316 = 21.104).
                newList.Add(@"M 401.104,74C 436.451,74 465.104,102.654 465.104,138C 465.104,173.346 436.451,202 401.104,202C 365.758,202 337.104,173.346 337.104,138C 337.104,102.654 365.758,74 401.104,74 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// The same table turned upright. The bar spans x 212.667 to 255.667 and y 61 to 231 (43 by
		/// 170). The circle is centred at 234,146.104 with radius 64.
		/// </summary>
		public static List<string> RoundTableVertical2()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 255.667,65.9998L 255.667,226C 255.667,228.761 253.428,231 250.667,231L 217.667,231C 214.905,231 212.667,228.761 212.667,226L 212.667,65.9998C 212.667,63.2383 214.905,60.9998 217.667,60.9998L 250.667,60.9998C 253.428,60.9998 255.667,63.2383 255.667,65.9998 Z ");
                newList.Add(@"M 298,146.104C 298,181.451 269.346,210.104 234,210.104C 198.654,210.104 170,181.451 170,146.104C 170,110.758 198.654,82.1044 234,82.1044C 269.346,82.1044 298,110.758 298,146.104 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A single open segment from 248,47.0001 to 384,47.0001, which is 136 units long.
		/// </summary>
		public static List<string> HorizontalLine()
		{
            List<string> newList = new List<string>();

            try
            {
                // There is no Z and the path has no enclosed area, so a fill alone draws nothing.
                // It shows only when stroked.
                newList.Add(@"M 248,47.0001L 384,47.0001");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A single open segment from 380,61.5001 down to 380,162.5, which is 101 units long. Like
		/// HorizontalLine, it needs a stroke to be visible.
		/// </summary>
		public static List<string> VerticalLine()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 380,61.5001L 380,162.5");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A sharp-cornered rectangle spanning x 61.4999 to 86.4999 and y 16.5001 to 505.5, which
		/// is 25 by 489. It is drawn with four straight lines and no curves.
		/// </summary>
		public static List<string> VerticalWall()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 61.4999,16.5001L 86.4999,16.5001L 86.4999,505.5L 61.4999,505.5L 61.4999,16.5001 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A 25 by 489 rectangle (x 21.4999 to 46.4999, y 13.5002 to 502.5) with radius-5 corners.
		/// Its size matches VerticalWall.
		/// </summary>
		public static List<string> VerticalWallRounded()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 26.4999,13.5002L 41.4999,13.5002C 44.2613,13.5002 46.4999,15.7388 46.4999,18.5002L 46.4999,497.5C 46.4999,500.261 44.2613,502.5 41.4999,502.5L 26.4999,502.5C 23.7385,502.5 21.4999,500.261 21.4999,497.5L 21.4999,18.5002C 21.4999,15.7388 23.7385,13.5002 26.4999,13.5002 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A sharp-cornered rectangle spanning x 25.5001 to 514.5 and y 718.5 to 743.5, which is
		/// 489 by 25, VerticalWall's size turned on its side. Its large y values show that the
		/// stencils are not drawn around a common origin.
		/// </summary>
		public static List<string> HorizontalWall()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 514.5,718.5L 514.5,743.5L 25.5001,743.5L 25.5001,718.5L 514.5,718.5 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A 489 by 25 rectangle (x 28.5001 to 517.5, y 679.5 to 704.5) with radius-5 corners.
		/// </summary>
		public static List<string> HorizontalWallRounded()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 517.5,684.5L 517.5,699.5C 517.5,702.261 515.261,704.5 512.5,704.5L 33.5001,704.5C 30.7386,704.5 28.5001,702.261 28.5001,699.5L 28.5001,684.5C 28.5001,681.739 30.7386,679.5 33.5001,679.5L 512.5,679.5C 515.261,679.5 517.5,681.739 517.5,684.5 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A four-point outline. The short side goes from 113.274,178.951 to 130.951,161.274, which
		/// is 17.677 on each axis, or 25 units at 45° (17.677 × √2). The long side moves 345.775 on
		/// each axis, or 489 units. So this is the 25 by 489 wall rotated 45°.
		/// </summary>
		public static List<string> AngleWallTopLeft()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 113.274,178.951L 130.951,161.274L 476.726,507.049L 459.049,524.727L 113.274,178.951 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// The 25 by 489 wall rotated 45°, with rounded corners. The straight short side from
		/// 313.809,209.816 to 324.415,199.209 is 10.606 per axis, which is 15 units. Adding two
		/// 5-unit corners gives a thickness of 25. The straight long side is 338.703 per axis,
		/// which is 479 units, plus 10 for the corners, giving 489.
		/// </summary>
		public static List<string> AngleWallTopLeftRounded()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 313.809,209.816L 324.415,199.209C 326.368,197.256 329.534,197.256 331.487,199.209L 670.19,537.913C 672.143,539.866 672.143,543.031 670.19,544.984L 659.584,555.591C 657.631,557.543 654.466,557.543 652.513,555.591L 313.809,216.887C 311.856,214.934 311.856,211.768 313.809,209.816 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// The 25 by 489 wall slanting the other way. From 644.951,708.726 it steps 17.677 back on
		/// both axes for the 25-unit end. It then runs 345.775 up and to the right for the 489-unit
		/// side.
		/// </summary>
		public static List<string> AngleWallTopRight()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 644.951,708.726L 627.274,691.049L 973.049,345.274L 990.726,362.951L 644.951,708.726 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A sharp-cornered outline spanning x 519 to 617 and y 126 to 222. That is 98 wide by 96
		/// tall, so it is not exactly square.
		/// </summary>
		public static List<string> Square()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 519,126L 617,126L 617,222L 519,222L 519,126 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// The rounded version spans x 518 to 616 and y 23 to 119, which is also 98 by 96, with
		/// radius-5 corners. It sits just above Square's 126 to 222 span.
		/// </summary>
		public static List<string> SquareRounded()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 523,23L 611,23C 613.761,23 616,25.2386 616,28L 616,114C 616,116.761 613.761,119 611,119L 523,119C 520.239,119 518,116.761 518,114L 518,28C 518,25.2386 520.239,23 523,23 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A sharp-cornered rectangle spanning x 843 to 971 and y 27.5001 to 90.4999, which is 128
		/// by 63.
		/// </summary>
		public static List<string> HorizontalRectangle()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 843,27.5001L 971,27.5001L 971,90.4999L 843,90.4999L 843,27.5001 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// Same 128 by 63 size at x 843 to 971 and y 97.5 to 160.5, with radius-5 corners. It sits
		/// directly below HorizontalRectangle, 7 units lower.
		/// </summary>
		public static List<string> HorizontalRectangleRounded()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 848,97.5L 966,97.5C 968.761,97.5 971,99.7386 971,102.5L 971,155.5C 971,158.261 968.761,160.5 966,160.5L 848,160.5C 845.239,160.5 843,158.261 843,155.5L 843,102.5C 843,99.7386 845.239,97.5 848,97.5 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A sharp-cornered rectangle spanning x 769.5 to 832.5 and y 28 to 156, which is 63 by
		/// 128, HorizontalRectangle's size turned upright.
		/// </summary>
		public static List<string> VerticalRectangle()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 832.5,28L 832.5,156L 769.5,156L 769.5,28L 832.5,28 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A 63 by 128 rectangle with corners rounded at radius 5.
		/// </summary>
		public static List<string> VerticalRectangleRounded()
		{
            List<string> newList = new List<string>();

            try
            {
                // Spans x 696.5 to 759.5 and y 29 to 157, just left of VerticalRectangle, which
                // starts at x 769.5.
                newList.Add(@"M 759.5,34L 759.5,152C 759.5,154.761 757.261,157 754.5,157L 701.5,157C 698.739,157 696.5,154.761 696.5,152L 696.5,34C 696.5,31.2386 698.739,29 701.5,29L 754.5,29C 757.261,29 759.5,31.2386 759.5,34 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A circle centred at 869,252 with radius 72.5 (941.5 − 869), the same size as
		/// RoundTableBar's circle. It is drawn from its top point with four quarter arcs.
		/// </summary>
		public static List<string> Circle()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 869,179.5C 909.041,179.5 941.5,211.959 941.5,252C 941.5,292.041 909.041,324.5 869,324.5C 828.959,324.5 796.5,292.041 796.5,252C 796.5,211.959 828.959,179.5 869,179.5 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// An open segment from 174.5,12.2501 to 239.5,77.7501. It moves 65 right and 65.5 down, so
		/// it runs at almost 45°, and like the other lines it has no area to fill.
		/// </summary>
		public static List<string> AngleLineLeft()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 174.5,12.2501L 239.5,77.7501");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// An open segment from 336.75,128.5 to 271.25,193.5. It moves 65.5 left and 65 down, which
		/// mirrors AngleLineLeft.
		/// </summary>
		public static List<string> AngleLineRight()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 336.75,128.5L 271.25,193.5");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// The rounded 25 by 489 wall slanting opposite to AngleWallTopLeftRounded. The short
		/// straight side from 663.761,743.19 to 653.154,732.584 is 10.607 per axis, which is 15
		/// units. The long straight side from 653.154,725.513 to 991.858,386.809 is 338.704 per
		/// axis, which is 479 units.
		/// </summary>
		public static List<string> AngleWallTopRightRounded()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 663.761,743.19L 653.154,732.584C 651.202,730.631 651.202,727.465 653.154,725.513L 991.858,386.809C 993.81,384.856 996.976,384.856 998.929,386.809L 1009.54,397.416C 1011.49,399.368 1011.49,402.534 1009.54,404.487L 670.832,743.19C 668.879,745.143 665.713,745.143 663.761,743.19 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// Three rounded rectangles, each tilted by a small fraction of a unit. The first is an
		/// upright bar of about 51.7 by 136.4, the second a flat bar of about 136.4 by 51.7, and
		/// the last a table of about 97 by 95.5.
		/// </summary>
		public static List<string> SquareTable4()
		{
            List<string> newList = new List<string>();

            try
            {
                // The slight tilt shows in the left edge: x is 175.714 at y 150.102 but 175.686 at
                // y 23.676. Corner curves still use the 2.761 handle of a radius-5 arc.
                newList.Add(@"M 222.458,155.091L 180.715,155.1C 177.953,155.101 175.714,152.863 175.714,150.102L 175.686,23.676C 175.686,20.9145 177.924,18.6755 180.685,18.6749L 222.428,18.6658C 225.19,18.6652 227.429,20.9033 227.43,23.6647L 227.457,150.09C 227.458,152.852 225.219,155.091 222.458,155.091 Z ");
                newList.Add(@"M 269.291,66.6159L 269.365,108.359C 269.37,111.121 267.135,113.363 264.374,113.368L 137.949,113.593C 135.187,113.598 132.945,111.363 132.94,108.601L 132.866,66.8581C 132.861,64.0967 135.095,61.8542 137.857,61.8493L 264.282,61.6248C 267.044,61.6199 269.286,63.8545 269.291,66.6159 Z ");
                // The table outline, spanning about x 153.5 to 250.6 and y 39.1 to 134.8, is the
                // last entry, after both bars.
                newList.Add(@"M 250.488,44.1102L 250.64,129.61C 250.645,132.372 248.411,134.614 245.649,134.619L 158.673,134.773C 155.911,134.778 153.669,132.544 153.664,129.782L 153.512,44.2823C 153.507,41.5209 155.742,39.2784 158.503,39.2735L 245.48,39.1191C 248.241,39.1141 250.484,41.3487 250.488,44.1102 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// The same three-part layout rotated 45°. The first outline runs from 459.689,112.862 up
		/// to 549.327,16.618. The last entry is again the table.
		/// </summary>
		public static List<string> SquareTable4Diagonal()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 489.132,142.452L 459.689,112.862C 457.742,110.904 457.75,107.738 459.707,105.79L 549.327,16.618C 551.284,14.6702 554.45,14.6782 556.398,16.6357L 585.841,46.2264C 587.789,48.1839 587.781,51.3497 585.823,53.2975L 496.203,142.47C 494.246,144.418 491.08,144.41 489.132,142.452 Z ");
                newList.Add(@"M 584.89,113.267L 555.345,142.756C 553.39,144.707 550.224,144.704 548.274,142.749L 458.962,53.2686C 457.011,51.3141 457.014,48.1484 458.968,46.1976L 488.513,16.7084C 490.468,14.7576 493.633,14.7606 495.584,16.7151L 584.896,106.196C 586.847,108.15 586.844,111.316 584.89,113.267 Z ");
                newList.Add(@"M 587.587,84.0646L 527.073,144.465C 525.118,146.416 521.952,146.413 520.002,144.459L 458.558,82.8989C 456.607,80.9445 456.61,77.7786 458.565,75.8278L 519.079,15.4271C 521.034,13.4764 524.2,13.4793 526.15,15.4338L 587.594,76.9936C 589.545,78.9481 589.542,82.1139 587.587,84.0646 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A nearly upright bar of about 52 by 136.4 (x 38.2 to 90.1), then a table of about 95.6
		/// by 97 (x 16.1 to 111.8, y 34.6 to 131.8). Both edges are tilted by fractions of a unit.
		/// </summary>
		public static List<string> SquareTable2Vertical()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 85.1575,151.426L 43.4143,151.5C 40.6528,151.505 38.4103,149.27 38.4054,146.509L 38.181,20.0833C 38.1761,17.3219 40.4106,15.0793 43.1721,15.0745L 84.9153,15.0003C 87.6767,14.9954 89.9193,17.23 89.9242,19.9915L 90.1486,146.417C 90.1535,149.178 87.9189,151.421 85.1575,151.426 Z ");
                newList.Add(@"M 106.788,131.623L 21.2883,131.775C 18.5269,131.78 16.2843,129.545 16.2794,126.784L 16.125,39.8069C 16.1201,37.0455 18.3547,34.803 21.1162,34.7981L 106.616,34.6463C 109.378,34.6414 111.62,36.876 111.625,39.6374L 111.78,126.614C 111.784,129.375 109.55,131.618 106.788,131.623 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// The horizontal counterpart. The bar spans about x 295.8 to 432.3 and y 58.9 to 110.9.
		/// The table spans about x 316.5 to 413.6 and y 36.4 to 132.1.
		/// </summary>
		public static List<string> SquareTable2Horizontal()
		{
            List<string> newList = new List<string>();

            try
            {
                // The tilt shows on the right edge: x is 432.252 at y 63.9291 but 432.326 at y
                // 105.672.
                newList.Add(@"M 432.252,63.9291L 432.326,105.672C 432.331,108.434 430.096,110.676 427.335,110.681L 300.909,110.906C 298.148,110.911 295.905,108.676 295.9,105.915L 295.826,64.1713C 295.821,61.4099 298.056,59.1673 300.817,59.1624L 427.243,58.938C 430.004,58.933 432.247,61.1677 432.252,63.9291 Z ");
                newList.Add(@"M 413.449,41.4233L 413.601,126.923C 413.606,129.685 411.371,131.927 408.61,131.932L 321.633,132.087C 318.872,132.092 316.629,129.857 316.624,127.095L 316.473,41.5955C 316.468,38.834 318.702,36.5915 321.464,36.5866L 408.44,36.4322C 411.202,36.4273 413.444,38.6619 413.449,41.4233 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A diagonal bar, then a diagonal table. The bar's long side runs from 181.689,268.112 to
		/// 271.327,171.868, up and to the right.
		/// </summary>
		public static List<string> SquareTable2DiagonalTopRight()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 211.132,297.702L 181.689,268.112C 179.742,266.154 179.75,262.988 181.707,261.041L 271.327,171.868C 273.284,169.92 276.45,169.928 278.398,171.886L 307.841,201.476C 309.789,203.434 309.781,206.6 307.823,208.548L 218.203,297.72C 216.246,299.668 213.08,299.66 211.132,297.702 Z ");
                // The table outline's sides, such as 309.587,239.315 to 249.073,299.715, have
                // roughly equal x and y changes (60.5 and 60.4), so it is rotated about 45°.
                newList.Add(@"M 309.587,239.315L 249.073,299.715C 247.118,301.666 243.952,301.663 242.002,299.709L 180.558,238.149C 178.607,236.195 178.61,233.029 180.565,231.078L 241.079,170.677C 243.034,168.726 246.2,168.729 248.15,170.684L 309.594,232.244C 311.545,234.198 311.542,237.364 309.587,239.315 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// Two rounded boxes. The first spans x 352.451 to 476.451 and y 204.322 to 239.322 (124 by
		/// 35). The second spans x 365.076 to 464.076 and y 191.446 to 252.446 (99 by 61). Both
		/// have radius-5 corners.
		/// </summary>
		public static List<string> DeuceHorizontal()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 476.451,209.322L 476.451,234.322C 476.451,237.083 474.212,239.322 471.451,239.322L 357.451,239.322C 354.689,239.322 352.451,237.083 352.451,234.322L 352.451,209.322C 352.451,206.56 354.689,204.322 357.451,204.322L 471.451,204.322C 474.212,204.322 476.451,206.56 476.451,209.322 Z ");
                newList.Add(@"M 464.076,196.446L 464.076,247.446C 464.076,250.207 461.837,252.446 459.076,252.446L 370.076,252.446C 367.314,252.446 365.076,250.207 365.076,247.446L 365.076,196.446C 365.076,193.685 367.314,191.446 370.076,191.446L 459.076,191.446C 461.837,191.446 464.076,193.685 464.076,196.446 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// The upright form. The first box spans x 648.576 to 683.576 and y 15.9464 to 139.946 (35
		/// by 124). The second spans x 634.576 to 695.576 and y 27.9464 to 126.946 (61 by 99).
		/// </summary>
		public static List<string> DeuceVertical()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 653.576,15.9464L 678.576,15.9464C 681.337,15.9464 683.576,18.1849 683.576,20.9463L 683.576,134.946C 683.576,137.708 681.337,139.946 678.576,139.946L 653.576,139.946C 650.815,139.946 648.576,137.708 648.576,134.946L 648.576,20.9463C 648.576,18.1849 650.815,15.9464 653.576,15.9464 Z ");
                newList.Add(@"M 639.576,27.9464L 690.576,27.9464C 693.337,27.9464 695.576,30.1849 695.576,32.9464L 695.576,121.946C 695.576,124.708 693.337,126.946 690.576,126.946L 639.576,126.946C 636.814,126.946 634.576,124.708 634.576,121.946L 634.576,32.9464C 634.576,30.1849 636.814,27.9464 639.576,27.9464 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// A diagonal bar and a diagonal table, slanting opposite to SquareTable2DiagonalTopRight.
		/// The bar's long side runs from 62.2318,176.827 to 151.404,266.447, down and to the right.
		/// </summary>
		public static List<string> SquareTable2DiagonalTopLeft()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 25.57,206.253L 55.1607,176.81C 57.1182,174.862 60.284,174.87 62.2318,176.827L 151.404,266.447C 153.352,268.405 153.344,271.57 151.387,273.518L 121.796,302.961C 119.838,304.909 116.673,304.901 114.725,302.944L 25.5523,213.324C 23.6046,211.366 23.6125,208.2 25.57,206.253 Z ");
                newList.Add(@"M 83.9576,304.708L 23.5569,244.193C 21.6062,242.239 21.6091,239.073 23.5636,237.122L 85.1234,175.678C 87.0779,173.727 90.2437,173.73 92.1945,175.685L 152.595,236.2C 154.546,238.154 154.543,241.32 152.589,243.271L 91.0287,304.714C 89.0742,306.665 85.9084,306.662 83.9576,304.708 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// Five entries. First come two flat bars of about 136.5 by 27 (y about 391 to 418 and 422
		/// to 450). Next come two upright bars of about 27.9 by 136.6 (x about 249.9 to 277.7 and
		/// 280.9 to 308.7). Last comes the table of about 97.5 by 96 (x 230.6 to 328.1, y 373.9 to
		/// 470).
		/// </summary>
		public static List<string> SquareTable8()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 210.467,412.954L 210.597,396.081C 210.619,393.319 212.874,391.098 215.636,391.12L 342.058,392.099C 344.819,392.12 347.04,394.376 347.019,397.137L 346.888,414.01C 346.867,416.772 344.611,418.993 341.85,418.972L 215.428,417.992C 212.666,417.971 210.445,415.715 210.467,412.954 Z ");
                newList.Add(@"M 210.467,444.265L 210.597,427.392C 210.619,424.63 212.874,422.409 215.636,422.431L 342.058,423.41C 344.819,423.431 347.04,425.687 347.019,428.448L 346.888,445.321C 346.867,448.083 344.611,450.304 341.85,450.283L 215.428,449.303C 212.666,449.282 210.445,447.026 210.467,444.265 Z ");
                newList.Add(@"M 271.724,491.014L 254.851,490.883C 252.089,490.862 249.868,488.606 249.89,485.845L 250.869,359.423C 250.89,356.662 253.146,354.44 255.907,354.462L 272.781,354.592C 275.542,354.614 277.763,356.87 277.742,359.631L 276.763,486.053C 276.741,488.814 274.486,491.035 271.724,491.014 Z ");
                newList.Add(@"M 302.724,491.014L 285.851,490.883C 283.09,490.862 280.868,488.606 280.89,485.845L 281.869,359.423C 281.89,356.662 284.146,354.44 286.907,354.462L 303.781,354.593C 306.542,354.614 308.763,356.87 308.742,359.631L 307.763,486.053C 307.741,488.814 305.485,491.036 302.724,491.014 Z ");
                // The table is the last entry, after all four bars, matching the order used by
                // SquareTable4 and SquareTable2Vertical.
                newList.Add(@"M 328.101,379.496L 327.572,464.994C 327.555,467.756 325.302,469.98 322.541,469.963L 235.566,469.425C 232.805,469.408 230.58,467.156 230.597,464.394L 231.126,378.896C 231.143,376.134 233.395,373.91 236.157,373.927L 323.132,374.465C 325.893,374.482 328.118,376.734 328.101,379.496 Z ");
                return newList;
            }
            catch (Exception e)
            {
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }

		/// <summary>
		/// Four bars at about 45° followed by a rotated table. The first pair, such as from
		/// 67.0247,409.68 to 165.441,496.927, run down and to the right, and the second pair run up
		/// and to the right.
		/// </summary>
		public static List<string> SquareTable8Diagonal()
		{
            List<string> newList = new List<string>();

            try
            {
                newList.Add(@"M 55.3593,421.872L 67.0247,409.68C 68.9338,407.685 72.0988,407.615 74.094,409.524L 165.441,496.927C 167.436,498.836 167.506,502.001 165.597,503.996L 153.931,516.188C 152.022,518.183 148.857,518.253 146.862,516.344L 55.5153,428.941C 53.5201,427.032 53.4503,423.867 55.3593,421.872 Z ");
                newList.Add(@"M 33.8888,444.662L 45.5542,432.47C 47.4632,430.475 50.6283,430.405 52.6235,432.314L 143.97,519.717C 145.965,521.626 146.035,524.791 144.126,526.786L 132.461,538.978C 130.552,540.973 127.387,541.043 125.391,539.134L 34.0448,451.731C 32.0495,449.822 31.9797,446.657 33.8888,444.662 Z ");
                newList.Add(@"M 46.419,520.695L 34.227,509.029C 32.2318,507.12 32.162,503.955 34.071,501.96L 121.474,410.613C 123.383,408.618 126.548,408.548 128.543,410.457L 140.735,422.123C 142.73,424.032 142.8,427.197 140.891,429.192L 53.4884,520.539C 51.5793,522.534 48.4142,522.604 46.419,520.695 Z ");
                newList.Add(@"M 68.9826,541.952L 56.7909,530.286C 54.7957,528.377 54.7258,525.212 56.6349,523.217L 144.038,431.871C 145.947,429.875 149.112,429.806 151.107,431.715L 163.299,443.38C 165.294,445.289 165.364,448.454 163.455,450.449L 76.052,541.796C 74.1429,543.791 70.9778,543.861 68.9826,541.952 Z ");
                // The table's side from 163.924,478.183 to 104.911,540.052 moves about 59 on each
                // axis, confirming a near-45° rotation. The five strings are returned in this
                // order.
                newList.Add(@"M 163.924,478.183L 104.911,540.052C 103.005,542.05 99.8401,542.125 97.8419,540.219L 34.9048,480.186C 32.9067,478.28 32.8319,475.115 34.7378,473.117L 93.751,411.249C 95.657,409.25 98.8219,409.176 100.82,411.082L 163.757,471.114C 165.755,473.02 165.83,476.185 163.924,478.183 Z ");
                return newList;
            }
            catch (Exception e)
            {
                // The error is reported and the fallback appended. If one of the later Add calls
                // threw, the outlines already added would stay ahead of the fallback.
                Crashes.TrackError(e);
                newList.Add(missingStencil);
                return newList;
            }
        }
	}
}
