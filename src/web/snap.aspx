<%@ Page Language="C#" Inherits="Snap.Snap" %>
