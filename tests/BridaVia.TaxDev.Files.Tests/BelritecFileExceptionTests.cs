using System;
using System.Collections.Generic;
using BridaVia.TaxDev.Files;
using Xunit;

namespace BridaVia.TaxDev.Files.Tests
{
    public class BelritecFileExceptionTests
    {
        [Fact]
        public void FactoriesBuildTheirMessages()
        {
            Assert.Equal("Invalid UP line format (CSV): [] in [1,2]",
                BelritecFileException.FromInvalidLineFormat("UP", "CSV", "", "1,2").Message);
            Assert.Equal("Invalid LD line value (T): [x] in [T x]",
                BelritecFileException.FromInvalidLineValue("LD", "T", "x", "T x").Message);
            Assert.Equal("Invalid file path (Read): [a.b]",
                BelritecFileException.FromInvalidFilePath("Read", "a.b").Message);
            var inner = new InvalidOperationException("boom");
            var ex = BelritecFileException.FromProcessingError("Read", "spec", "v", inner);
            Assert.Equal("Read processing error (spec): [v]", ex.Message);
            Assert.Same(inner, ex.InnerException);
        }

        [Fact]
        public void FormatMessageListsLineAndLimitedInnerExceptions()
        {
            var ex = BelritecFileException.FromProcessingError("Read", "s", "v",
                new InvalidOperationException("outer", new ArgumentException("deep")));
            ex.LineInFile = 7;
            Assert.Equal(new List<string> {
                " 1. Read processing error (s): [v]",
                "    Line: 7",
                "    Inner Exception: InvalidOperationException",
                "    outer" }, ex.FormatMessage(1));
            Assert.Empty(((BelritecFileException)null).FormatMessage());
        }

        [Fact]
        public void FormatMessagesNumbersAndSeparatesEntries()
        {
            var list = new List<BelritecFileException> {
                BelritecFileException.FromInvalidFilePath("a", "b"),
                BelritecFileException.FromInvalidFilePath("c", "d") };
            Assert.Equal(new List<string> {
                " 1. Invalid file path (a): [b]", "---",
                " 2. Invalid file path (c): [d]", "---" }, list.FormatMessages());
            Assert.Empty(new List<BelritecFileException>().FormatMessages());
        }
    }
}
