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
            var sw = Stopwatch.StartNew();
            MessageBox_AutoClosing.ShowA("closes itself", "autoclose test", MessageBoxButtons.OK, MessageBoxIcon.Information, 700);
            Assert.InRange(sw.ElapsedMilliseconds, 600, 30000);
        }
    }
}
