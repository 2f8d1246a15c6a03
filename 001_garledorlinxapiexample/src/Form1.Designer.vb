<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnPlaceBuyOrder = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_linxTitle = New System.Windows.Forms.Label()
        Me.btnGetQuote = New System.Windows.Forms.Button()
        Me.btnSystemInfo = New System.Windows.Forms.Button()
        Me.btnGetAccounts = New System.Windows.Forms.Button()
        Me.btnPlaceSellOrder = New System.Windows.Forms.Button()
        Me.btnQueryAccountPositions = New System.Windows.Forms.Button()
        Me.btnGetHistoricalData = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnCancelORders = New System.Windows.Forms.Button()
        Me.btnCancelAll = New System.Windows.Forms.Button()
        Me.btnGetOrderlistExecuted = New System.Windows.Forms.Button()
        Me.btnGetCanceledOrders = New System.Windows.Forms.Button()
        Me.btnLoadFromFile = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.lblConnectionInfo = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.cmbAccountsList = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnPlaceBuyOrder
        '
        Me.btnPlaceBuyOrder.Location = New System.Drawing.Point(23, 303)
        Me.btnPlaceBuyOrder.Name = "btnPlaceBuyOrder"
        Me.btnPlaceBuyOrder.Size = New System.Drawing.Size(189, 23)
        Me.btnPlaceBuyOrder.TabIndex = 0
        Me.btnPlaceBuyOrder.Text = "Place Buy Order"
        Me.btnPlaceBuyOrder.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 40.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(17, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(431, 63)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "[ i o n  D  E S  K ]"
        '
        'lbl_linxTitle
        '
        Me.lbl_linxTitle.AutoSize = True
        Me.lbl_linxTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_linxTitle.Location = New System.Drawing.Point(22, 120)
        Me.lbl_linxTitle.Name = "lbl_linxTitle"
        Me.lbl_linxTitle.Size = New System.Drawing.Size(386, 31)
        Me.lbl_linxTitle.TabIndex = 2
        Me.lbl_linxTitle.Text = "Linx API : Client Examples : V9"
        '
        'btnGetQuote
        '
        Me.btnGetQuote.Location = New System.Drawing.Point(218, 332)
        Me.btnGetQuote.Name = "btnGetQuote"
        Me.btnGetQuote.Size = New System.Drawing.Size(189, 23)
        Me.btnGetQuote.TabIndex = 3
        Me.btnGetQuote.Text = "Get Quote"
        Me.btnGetQuote.UseVisualStyleBackColor = True
        '
        'btnSystemInfo
        '
        Me.btnSystemInfo.Location = New System.Drawing.Point(23, 225)
        Me.btnSystemInfo.Name = "btnSystemInfo"
        Me.btnSystemInfo.Size = New System.Drawing.Size(134, 23)
        Me.btnSystemInfo.TabIndex = 4
        Me.btnSystemInfo.Text = "Check Connection"
        Me.btnSystemInfo.UseVisualStyleBackColor = True
        '
        'btnGetAccounts
        '
        Me.btnGetAccounts.Location = New System.Drawing.Point(413, 303)
        Me.btnGetAccounts.Name = "btnGetAccounts"
        Me.btnGetAccounts.Size = New System.Drawing.Size(189, 23)
        Me.btnGetAccounts.TabIndex = 4
        Me.btnGetAccounts.Text = "Get Accounts"
        Me.btnGetAccounts.UseVisualStyleBackColor = True
        '
        'btnPlaceSellOrder
        '
        Me.btnPlaceSellOrder.Location = New System.Drawing.Point(23, 332)
        Me.btnPlaceSellOrder.Name = "btnPlaceSellOrder"
        Me.btnPlaceSellOrder.Size = New System.Drawing.Size(189, 23)
        Me.btnPlaceSellOrder.TabIndex = 5
        Me.btnPlaceSellOrder.Text = "Place Sell Order"
        Me.btnPlaceSellOrder.UseVisualStyleBackColor = True
        '
        'btnQueryAccountPositions
        '
        Me.btnQueryAccountPositions.Location = New System.Drawing.Point(413, 361)
        Me.btnQueryAccountPositions.Name = "btnQueryAccountPositions"
        Me.btnQueryAccountPositions.Size = New System.Drawing.Size(189, 23)
        Me.btnQueryAccountPositions.TabIndex = 6
        Me.btnQueryAccountPositions.Text = "Query Account Positions"
        Me.btnQueryAccountPositions.UseVisualStyleBackColor = True
        '
        'btnGetHistoricalData
        '
        Me.btnGetHistoricalData.Location = New System.Drawing.Point(218, 303)
        Me.btnGetHistoricalData.Name = "btnGetHistoricalData"
        Me.btnGetHistoricalData.Size = New System.Drawing.Size(189, 23)
        Me.btnGetHistoricalData.TabIndex = 7
        Me.btnGetHistoricalData.Text = "Get Historical Data"
        Me.btnGetHistoricalData.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(413, 332)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(189, 23)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "Get Account Postions"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnCancelORders
        '
        Me.btnCancelORders.Location = New System.Drawing.Point(23, 361)
        Me.btnCancelORders.Name = "btnCancelORders"
        Me.btnCancelORders.Size = New System.Drawing.Size(189, 23)
        Me.btnCancelORders.TabIndex = 9
        Me.btnCancelORders.Text = "Cancel Orders in List"
        Me.btnCancelORders.UseVisualStyleBackColor = True
        '
        'btnCancelAll
        '
        Me.btnCancelAll.Location = New System.Drawing.Point(23, 390)
        Me.btnCancelAll.Name = "btnCancelAll"
        Me.btnCancelAll.Size = New System.Drawing.Size(189, 23)
        Me.btnCancelAll.TabIndex = 10
        Me.btnCancelAll.Text = "Cancel All Per Account"
        Me.btnCancelAll.UseVisualStyleBackColor = True
        '
        'btnGetOrderlistExecuted
        '
        Me.btnGetOrderlistExecuted.Location = New System.Drawing.Point(23, 540)
        Me.btnGetOrderlistExecuted.Name = "btnGetOrderlistExecuted"
        Me.btnGetOrderlistExecuted.Size = New System.Drawing.Size(189, 23)
        Me.btnGetOrderlistExecuted.TabIndex = 11
        Me.btnGetOrderlistExecuted.Text = "Get Executed Orders"
        Me.btnGetOrderlistExecuted.UseVisualStyleBackColor = True
        '
        'btnGetCanceledOrders
        '
        Me.btnGetCanceledOrders.Location = New System.Drawing.Point(23, 419)
        Me.btnGetCanceledOrders.Name = "btnGetCanceledOrders"
        Me.btnGetCanceledOrders.Size = New System.Drawing.Size(189, 23)
        Me.btnGetCanceledOrders.TabIndex = 12
        Me.btnGetCanceledOrders.Text = "Get Cancelled Orders"
        Me.btnGetCanceledOrders.UseVisualStyleBackColor = True
        '
        'btnLoadFromFile
        '
        Me.btnLoadFromFile.Location = New System.Drawing.Point(23, 448)
        Me.btnLoadFromFile.Name = "btnLoadFromFile"
        Me.btnLoadFromFile.Size = New System.Drawing.Size(189, 23)
        Me.btnLoadFromFile.TabIndex = 12
        Me.btnLoadFromFile.Text = "Load Template from File"
        Me.btnLoadFromFile.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(608, 303)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(189, 23)
        Me.Button2.TabIndex = 13
        Me.Button2.Text = "Subscribe to Events"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Purple
        Me.Label2.Location = New System.Drawing.Point(18, 197)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(119, 25)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Connectivity"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Purple
        Me.Label3.Location = New System.Drawing.Point(18, 275)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 25)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Order"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Purple
        Me.Label4.Location = New System.Drawing.Point(213, 275)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 25)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Data"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Purple
        Me.Label5.Location = New System.Drawing.Point(603, 275)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(209, 25)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "Subscription ( Events )"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Purple
        Me.Label6.Location = New System.Drawing.Point(408, 275)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(84, 25)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Account"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(23, 482)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(189, 23)
        Me.Button3.TabIndex = 19
        Me.Button3.Text = "Load Template from File ( PLUS )"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(218, 361)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(189, 23)
        Me.Button4.TabIndex = 20
        Me.Button4.Text = "Remove Charts Cache"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(174, 225)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(168, 23)
        Me.Button5.TabIndex = 21
        Me.Button5.Text = "Connect to Local Computer"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(348, 225)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(168, 23)
        Me.Button6.TabIndex = 22
        Me.Button6.Text = "Connect to Remote Computer"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'lblConnectionInfo
        '
        Me.lblConnectionInfo.AutoSize = True
        Me.lblConnectionInfo.Location = New System.Drawing.Point(151, 206)
        Me.lblConnectionInfo.Name = "lblConnectionInfo"
        Me.lblConnectionInfo.Size = New System.Drawing.Size(80, 13)
        Me.lblConnectionInfo.TabIndex = 23
        Me.lblConnectionInfo.Text = "Connected to : "
        Me.lblConnectionInfo.Visible = False
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(608, 332)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(189, 23)
        Me.Button7.TabIndex = 24
        Me.Button7.Text = "Unsubscribe to Events"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'cmbAccountsList
        '
        Me.cmbAccountsList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAccountsList.FormattingEnabled = True
        Me.cmbAccountsList.Location = New System.Drawing.Point(413, 419)
        Me.cmbAccountsList.Name = "cmbAccountsList"
        Me.cmbAccountsList.Size = New System.Drawing.Size(189, 21)
        Me.cmbAccountsList.TabIndex = 25
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(413, 399)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 13)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "Accounts List"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(23, 511)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(189, 23)
        Me.Button8.TabIndex = 27
        Me.Button8.Text = "Load Template &  Place Order "
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Purple
        Me.Label8.Location = New System.Drawing.Point(603, 511)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 25)
        Me.Label8.TabIndex = 29
        Me.Label8.Text = "Addin"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(608, 539)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(189, 23)
        Me.Button10.TabIndex = 28
        Me.Button10.Text = "Load Addins in Memory"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(827, 648)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cmbAccountsList)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.lblConnectionInfo)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.btnLoadFromFile)
        Me.Controls.Add(Me.btnGetCanceledOrders)
        Me.Controls.Add(Me.btnGetOrderlistExecuted)
        Me.Controls.Add(Me.btnCancelAll)
        Me.Controls.Add(Me.btnCancelORders)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnGetHistoricalData)
        Me.Controls.Add(Me.btnQueryAccountPositions)
        Me.Controls.Add(Me.btnPlaceSellOrder)
        Me.Controls.Add(Me.btnGetAccounts)
        Me.Controls.Add(Me.btnSystemInfo)
        Me.Controls.Add(Me.btnGetQuote)
        Me.Controls.Add(Me.lbl_linxTitle)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnPlaceBuyOrder)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "garleDor : Linx API Examples"
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub
    Friend WithEvents btnPlaceBuyOrder As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl_linxTitle As System.Windows.Forms.Label
    Friend WithEvents btnGetQuote As System.Windows.Forms.Button
    Friend WithEvents btnSystemInfo As System.Windows.Forms.Button
    Friend WithEvents btnGetAccounts As System.Windows.Forms.Button
    Friend WithEvents btnPlaceSellOrder As System.Windows.Forms.Button
    Friend WithEvents btnQueryAccountPositions As System.Windows.Forms.Button
    Friend WithEvents btnGetHistoricalData As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnCancelORders As System.Windows.Forms.Button
    Friend WithEvents btnCancelAll As System.Windows.Forms.Button
    Friend WithEvents btnGetOrderlistExecuted As System.Windows.Forms.Button
    Friend WithEvents btnGetCanceledOrders As System.Windows.Forms.Button
    Friend WithEvents btnLoadFromFile As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents lblConnectionInfo As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents cmbAccountsList As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Button10 As System.Windows.Forms.Button

End Class
