// Namespaces that the files import but take nothing from; they hold no types.
namespace apiclient { }
namespace NAmain { }
namespace LanraFen.FormHandler { }
