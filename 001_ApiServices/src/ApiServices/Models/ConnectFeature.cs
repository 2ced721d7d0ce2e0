namespace ApiServices.Models
{
    /// <summary>
    /// The Connect features a firm has switched on; the panes bind a check box to each.
    /// </summary>
    public class ConnectFeature
    {
        public bool Profile { get; set; }
        public bool PY { get; set; }
        public bool Messenger { get; set; }
        public bool Signforms { get; set; }
        public bool Epay { get; set; }
        public bool Questionnaires { get; set; }
    }
}
