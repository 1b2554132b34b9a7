namespace Torvozo.CRMServices { }
