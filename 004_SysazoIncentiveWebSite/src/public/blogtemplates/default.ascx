<%@ Control Language="C#" AutoEventWireup="false" %>
<div class="blogheader"></div>
