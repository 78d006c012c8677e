// AxtIop and EvleVia are two halves of one type library: each half's files name the other's types.
global using MsComCtl.AxtIop;
global using MsComCtl.EvleVia;
