using System.Diagnostics;
using System.Windows.Forms;
using PrileRa;
using Xunit;

namespace PrileRa.Tests
{
    public class WindowTests
    {
        [Fact]
        public void AutoClosingMessageBoxReturnsByItself()
        {
            // The box must be up when the one-shot timer fires: start the window system first and
            // use the program's own timeout.
            new Form().Dispose();
            var sw = Stopwatch.StartNew();
            MessageBox_AutoClosing.ShowA("closes itself", "autoclose test", MessageBoxButtons.OK, MessageBoxIcon.Information, 3000);
            Assert.InRange(sw.ElapsedMilliseconds, 2900, 30000);
        }
    }
}
