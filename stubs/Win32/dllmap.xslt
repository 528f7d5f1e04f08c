<?xml version="1.0" encoding="utf-8"?>
<!-- Adds to a .config the Mono <dllmap> lines that send the Windows DLLs kernel32, user32 and
     winmm (any letter case, with or without .dll) to the stand-in libwin32stub.so, named by its
     full path in the parameter stub. Win32.targets applies it; the rest of the config stays as it is. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="xml" indent="yes" encoding="utf-8" />
  <xsl:param name="stub" />
  <xsl:template match="@*|node()">
    <xsl:copy><xsl:apply-templates select="@*|node()" /></xsl:copy>
  </xsl:template>
  <xsl:template match="/configuration">
    <xsl:copy>
      <xsl:apply-templates select="@*|node()" />
      <dllmap dll="i:kernel32" target="{$stub}" os="!windows" />
      <dllmap dll="i:kernel32.dll" target="{$stub}" os="!windows" />
      <dllmap dll="i:user32" target="{$stub}" os="!windows" />
      <dllmap dll="i:user32.dll" target="{$stub}" os="!windows" />
      <dllmap dll="i:winmm" target="{$stub}" os="!windows" />
      <dllmap dll="i:winmm.dll" target="{$stub}" os="!windows" />
    </xsl:copy>
  </xsl:template>
</xsl:stylesheet>
