using System;
using System.IO;
using BridaVia.TaxDev.IO.Environment;
using Xunit;

namespace BridaVia.TaxDev.IO.Environment.Tests
{
    public class EnvironmentTests
    {
        [Fact]
        public void PackageNamesConvertBothWays()
        {
            // The input length picks the name kind: letter, short name, source name or long name.
            Assert.Equal(BelritecPackage.Individual, "i".ToBelritecPackage());
            Assert.Equal(BelritecPackage.SCorporation, "SBS".ToBelritecPackage());
            Assert.Equal(BelritecPackage.Partnership, "ptrb".ToBelritecPackage());
            Assert.Equal(BelritecPackage.SCorporation, "s-corporation".ToBelritecPackage());
            Assert.Equal(BelritecPackage.None, "XYZB".ToBelritecPackage());
            Assert.Equal(BelritecPackage.None, ((string)null).ToBelritecPackage());

            Assert.Equal("F", BelritecPackage.Fiduciary.ToCharacterName());
            Assert.Equal("TEXB", BelritecPackage.TaxExempt.ToSourceName());
            Assert.Equal("", BelritecPackage.All.ToShortName());
            Assert.Equal(8, BelritecPackage.All.ToList().Count);
            Assert.Empty(BelritecPackage.None.ToList());
            var names = BelritecPackages.GetAllShortNames(leadingBlank: true);
            Assert.Equal(new[] { "", "PER", "FID" }, names.GetRange(0, 3));
            Assert.Equal(9, names.Count);
        }

        [Fact]
        public void EveryLongNameConvertsBackToItsPackage()
        {
            foreach (var package in BelritecPackage.All.ToList())
                Assert.Equal(package, package.ToLongName().ToBelritecPackage());
        }

        [Fact]
        public void ProductNamesAndNumbersConvert()
        {
            Assert.Equal(BelritecProduct.MI, "mi".ToBelritecProduct());
            Assert.Equal(BelritecProduct.MI, "Michigan".ToBelritecProduct());
            Assert.Equal(BelritecProduct.Federal, "FED".ToBelritecProduct());
            Assert.Equal(BelritecProduct.None, "Atlantis".ToBelritecProduct());
            Assert.Equal("Philadelphia", BelritecProduct.PL.ToLongName());

            Assert.Equal(BelritecProduct.AL, 1.ToBelritecProduct());
            Assert.Equal(BelritecProduct.None, ((int)BelritecProduct.Unused1).ToBelritecProduct());
            Assert.Equal(BelritecProduct.None, ((int)BelritecProduct.All).ToBelritecProduct());
            Assert.Equal(BelritecProduct.None, ((byte)255).ToBelritecProduct());

            Assert.Equal(new[] { "PI", "PL", "BK", "GN", "LC" }, BelritecProducts.GetCityShortNamesByState(BelritecProduct.PA));
            Assert.DoesNotContain("DT", BelritecProducts.GetMichiganCommonShortNames());
            Assert.True(BelritecProduct.DT.GetProductInfo().IsCity);
            Assert.False(BelritecProduct.MI.GetProductInfo().IsCity);
            Assert.DoesNotContain("", BelritecProducts.GetAllShortNames());
        }

        [Theory]
        [InlineData(@"F:\SOURCE19\PERB\PGEF\1040.PGF")]
        [InlineData("/srv/SOURCE19/PERB/PGEF/1040.PGF")]
        public void PathsAreParsedWithEitherSeparator(string pgPath)
        {
            Assert.Equal("SOURCE19", pgPath.GetSourceYYFromPath());
            Assert.Equal(BelritecProduct.Federal, pgPath.GetProductFromPath());
            Assert.Equal(BelritecPackage.Individual, pgPath.GetPackageFromPath());
        }

        [Fact]
        public void PackageAndScreenComeFromOtherFolderKinds()
        {
            Assert.Equal(BelritecProduct.GA, @"x\STATE\GA\Screens\12_CRP.xml".GetProductFromPath());
            Assert.Equal(BelritecPackage.Corporation, @"x\STATE\GA\Screens\12_CRP.xml".GetPackageFromPath());
            Assert.Equal(12, "12_CRP.xml".GetScreenNumberFromPath());
            Assert.Equal(0, "1234.xml".GetScreenNumberFromPath());
            Assert.Equal(BelritecPackage.Fiduciary, "LinkBack/1041.F.MDF".GetPackageFromPath());
            Assert.Equal(BelritecPackage.None, "LinkBack/1041.FX.MDF".GetPackageFromPath());
            Assert.Equal(BelritecPackage.Estate, "x/STATE/NY/HELP/005.EST".GetPackageFromPath());
            Assert.Equal(BelritecPackage.None, "SOURCE19/readme.txt".GetPackageFromPath());

            Assert.Equal(Path.Combine("x/STATE/GA/", "HELP", "012.CRP"), "x/STATE/GA/SCREENS/12_CRP.xml".GetHelpPathFromScreenPath());
            Assert.Equal(Path.Combine("x/STATE/GA/", "SCREENS", "5_CRP.xml"), "x/STATE/GA/HELP/005.CRP".GetScreenPathFromHelpPath());
        }

        [Fact]
        public void PathsAreBuiltForFederalAndStateProducts()
        {
            string P(params string[] parts) => Path.Combine(parts);

            Assert.Equal(P("D", "SOURCE19", "PERB", "PGEF", "1040.PG"),
                BelritecPaths.GetPgFilePath("SOURCE19", BelritecProduct.Federal, BelritecPackage.Individual, "1040.i.mdf", "D"));
            Assert.Equal(P("D", "SOURCE19", "PERB", "PGEF", "sch.PG"),
                BelritecPaths.GetPgFilePath("SOURCE19", BelritecProduct.Federal, BelritecPackage.Individual, "sch", "D"));
            Assert.Equal(P("D", "SOURCE19", "State", "GA", "LinkBack", "500.C.MDF"),
                BelritecPaths.GetLinkbackFilePath("SOURCE19", BelritecProduct.GA, BelritecPackage.Corporation, "500.ld", "D"));
            Assert.Equal(P("D", "SOURCE19", "PERB", "Screens", "7.xml"),
                BelritecPaths.GetScreenFilePath("SOURCE19", BelritecProduct.Federal, BelritecPackage.Individual, 7, "D"));
            Assert.Equal(P("D", "SOURCE19", "State", "GA", "Screens"),
                BelritecPaths.GetScreenFilePath("SOURCE19", BelritecProduct.GA, BelritecPackage.Individual, 1000, "D"));
            Assert.Equal(P("D", "SOURCE19", "State", "GA", "INFO", "GAMENU.PER"),
                BelritecPaths.GetMenuFilePath("SOURCE19", BelritecProduct.GA, BelritecPackage.Individual, "D"));
            Assert.Equal(P("D", "SOURCE19", "State", "GA", "HELP", "007.PER"),
                BelritecPaths.GetHelpFilePath("SOURCE19", BelritecProduct.GA, BelritecPackage.Individual, 7, "D"));
            Assert.Equal(P("D", "SOURCE19", "PERB", "LD", "1040.LDF2"),
                P("D", "SOURCE19", "PERB", "PGEF", "1040.pgf").GetLdPathFromPgPath(isDuplex: true));
            Assert.Equal(P("D", "SOURCE19"),
                BelritecPaths.GetSourceDirectoryPath("D", "SOURCE19", BelritecProduct.Federal, BelritecPackage.All));
        }

        [Fact]
        public void YearHelpersFollowTheCurrentYear()
        {
            Assert.Equal(2019, BelritecYears.CurrentYear);
            Assert.Equal("SOURCE18", BelritecYears.SourcePY);
            Assert.Equal("SOURCE05", 2005.GetSourceYYFromYear());
            Assert.Equal(2019, "SOURCE19".GetYearFromSourceYY());
            Assert.Equal(1920, "SOURCE20".GetYearFromSourceYY());
            Assert.Equal(-1, "SOURCE1".GetYearFromSourceYY());
            Assert.Equal(new[] { "2017", "2018", "2019" }, 2017.GetYearListFromPY());
            Assert.Equal(new[] { "2017" }, BelritecYears.GetYearListFromRange(2019, 2017));
            Assert.Equal(new[] { "SOURCE18", "SOURCE19" }, 2018.GetSourceListFromPY());
        }

        [Fact]
        public void FileTypeComesFromExtensionAndFolder()
        {
            var root = Path.Combine(Path.GetTempPath(), "envtests-" + Guid.NewGuid().ToString("N"));
            string Make(params string[] parts)
            {
                var path = Path.Combine(root, Path.Combine(parts));
                Directory.CreateDirectory(Path.GetDirectoryName(path));
                File.WriteAllText(path, "");
                return path;
            }
            try
            {
                Assert.Equal(BelritecFileType.Screen, Make("PERB", "Screens", "7.xml").ToBelritecFileType());
                Assert.Equal(BelritecFileType.Info, Make("PERB", "INFO", "list.xml").ToBelritecFileType());
                Assert.Equal(BelritecFileType.Xml, Make("PERB", "data.xml").ToBelritecFileType());
                Assert.Equal(BelritecFileType.Help, Make("PERB", "HELP", "005").ToBelritecFileType());
                Assert.Equal(BelritecFileType.Pg, Make("PERB", "PGEF", "1040.pgf").ToBelritecFileType());
                Assert.Equal(BelritecFileType.LinkBack, Make("PERB", "LinkBack", "1040.I.MDF2").ToBelritecFileType());
                Assert.Equal(BelritecFileType.Up, Make("PERB", "a.up").ToBelritecFileType());
                Assert.Equal(BelritecFileType.Other, Make("PERB", "notes.txt").ToBelritecFileType());
                Assert.Equal(BelritecFileType.None, Path.Combine(root, "PERB").ToBelritecFileType());
                Assert.Equal(BelritecFileType.None, Path.Combine(root, "gone.bas").ToBelritecFileType());
            }
            finally
            {
                Directory.Delete(root, true);
            }
        }
    }
}
