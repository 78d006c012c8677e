// The explorer's events name the tree node as MSComctlLib.Node: the common controls of part 071.
global using MSComctlLib = MsComCtl.EvleVia;
