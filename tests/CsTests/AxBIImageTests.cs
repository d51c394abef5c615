/*
 * Checks that an AxBIImage never attached to a form rejects seven of its methods, each with
 * AxHost.InvalidActiveXStateException whose text names the method called.
 */
using System.Windows.Forms;
using AxBIIMAGELib;
using Xunit;

namespace CsTests
{
    /// <summary>003: the wrapper refuses every call until its control is attached (never, under mono).</summary>
    public class AxBIImageTests
    {
        [Fact]
        public void CallsBeforeTheControlIsAttachedThrowNamingTheMethod()
        {
            using (var ax = new AxBIImage())
            {
                short l = 0, a = 0, b = 0, buffer = 0, error = 0;
                long red = 0, green = 0, blue = 0, black = 0;
                // Each entry pairs the expected name with a lambda making the call; the arguments
                // only need to type-check, since the test expects every call to throw.
                var calls = new (string, System.Action)[]
                {
                    ("XYZtoLAB", () => ax.XYZtoLAB(1, 2, 3, ref l, ref a, ref b)),
                    ("ConvertColorSpace", () => ax.ConvertColorSpace(ref buffer, ref buffer, 1, 1, 2, false, 0)),
                    ("ColorConvolution", () => ax.ColorConvolution(1, false, false, 1, 3, "", ref buffer, ref error, 0, 0)),
                    ("DitherOrdered", () => ax.DitherOrdered(1, 0)),
                    ("SplitColorChannels", () => ax.SplitColorChannels(1, ref red, ref green, ref blue, ref black, 1)),
                    ("GetBiImageVersion", () => ax.GetBiImageVersion()),
                    ("AboutBox", () => ax.AboutBox()),
                };
                foreach (var (name, call) in calls)
                {
                    // Assert.Throws fails the test if the call returns normally or throws another
                    // exception type, and hands back the exception for the name check.
                    var ex = Assert.Throws<AxHost.InvalidActiveXStateException>(call);
                    // Mono's exception tells its method only through ToString ("Invoke:<name>").
                    Assert.Contains(name, ex.ToString());
                }
            }
        }
    }
}
