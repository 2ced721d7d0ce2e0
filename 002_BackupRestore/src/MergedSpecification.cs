/*
 * A backup specification that also lists the source specifications it merges.
 */
using System.Collections.Generic;

namespace BackupRestore
{
	public class MergedSpecification : BackupSpecification
	{
		public List<BackupSpecification> SourceSpecifications { get; set; } = new List<BackupSpecification>();
	}
}
