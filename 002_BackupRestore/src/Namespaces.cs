// Namespaces that the files import but take nothing from; they hold no types.
namespace DMI.Common { }
namespace DMI.Data { }
namespace DMI.Data.Endpoints { }
namespace DMI.API_Services { }
namespace Data { }
namespace Support { }
namespace NetCommon { }
