' Constructs the form by running base construction first, then calling InitializeComponent.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles

Imports Microsoft.Win32

Partial Public Class DownloadForm

    Public Sub New()

        MyBase.New()

        InitializeComponent()

    End Sub

End Class
