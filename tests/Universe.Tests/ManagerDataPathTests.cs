using System;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Payment.Services.CommonElements;
using Xunit;

namespace Universe.Tests
{
    public class ManagerDataPathTests
    {
        public ManagerDataPathTests()
        {
            Database.ConnectionString = "Server=127.0.0.1;Port=" + (Environment.GetEnvironmentVariable("MARIADB_PORT") ?? "3307")
                + ";User ID=pay;Password=pay;Database=universe";
        }

        [Fact]
        public void CommercialFunctionManagerWritesReadsAndDeletesARow()
        {
            string code = "T" + Guid.NewGuid().ToString("N").Substring(0, 8).ToUpperInvariant();
            CommercialFunctionManager manager = CommercialFunctionManager.Instance;

            CommercialFunction created = manager.GetNewInstance();
            created.CommercialFunctionCode = code;
            created.Description = "Test function";
            created.EdifactCode = "ED1";
            manager.SaveInstanceChangesToDataSet(created);
            manager.SaveAllChangesToDB();

            manager.Load();
            CommercialFunction read = manager.GetInstance(code);
            Assert.NotNull(read);
            Assert.NotSame(created, read);
            Assert.Equal("Test function", read.Description);
            Assert.Equal("ED1", read.EdifactCode);

            manager.DeleteInstance(code);
            manager.SaveAllChangesToDB();
            manager.Load();
            Assert.Null(manager.GetInstance(code));
        }
    }
}
