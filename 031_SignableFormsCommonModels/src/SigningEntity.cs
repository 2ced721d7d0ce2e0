/*
 * Holds a signer's identity and contact details together with match and error results. Equality
 * uses only SSN and DOB, so two entities with different names but the same SSN and DOB are equal.
 */
#region

using System;

#endregion

namespace SignableFormsCommon.Models
{
    public class SigningEntity
    {
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Address { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string UserId { get; set; }
        public string SSN { get; set; }
        public DateTime? DOB { get; set; }
        public string EMail { get; set; }
        public string Telephone { get; set; }

        public string encryptSSN { get; set; }

        public bool FoundValidMatch { get; set; }
        public string[] MatchDetails { get; set; }

        public int ErrorState { get; set; }

        public override bool Equals(object obj)
        {
            var otherEntity = obj as SigningEntity;
            if (otherEntity == null)
                return false;

            // Two null SSNs compare equal, and so do two null DOBs, so entities that lack both
            // values are all equal to each other.
            return (SSN == otherEntity.SSN) && (DOB == otherEntity.DOB);
        }

        public override int GetHashCode()
        {
            unchecked
            {
                // Uses the same two fields as Equals, so equal entities hash alike. A null SSN
                // contributes 0, and a null DOB hashes to 0.
                return ((SSN == null ? 0 : SSN.GetHashCode()) * 397) ^ DOB.GetHashCode();
            }
        }
    }
}
