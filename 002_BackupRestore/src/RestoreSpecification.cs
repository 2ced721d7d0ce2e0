/*
 * Extends a backup selection with the archive's totals, which RestoreDriver compares against
 * selected counts to choose whole-folder extraction.
 */
using System.Collections.Generic;
using Data;
using ApiServices;

namespace BackupRestore
{
    public class RestoreSpecification : BackupSpecification
    {
        public int TotalReturnCount { get; set; }
        public int TotalSetupFileCount { get; set; }
        public int TotalSystemFileCount { get; set; }
        public List<BackupSpecification> SourceSpecifications { get; set; }
    }
}
