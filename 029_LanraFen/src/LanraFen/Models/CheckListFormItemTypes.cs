namespace LanraFen.Models
{
    /// <summary>The kinds of checklist item (CheckListItem.Type) the portal shows.</summary>
    public static class CheckListFormItemTypes
    {
        /// <summary>A tick box; its Value is a bool.</summary>
        public const int CheckBox = 3;
    }
}
