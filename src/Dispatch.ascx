<%@ Control Language="C#" AutoEventWireup="false" Inherits="Welnovel.DNN.Modules.DMX.CatShortlist.Dispatch" %>
